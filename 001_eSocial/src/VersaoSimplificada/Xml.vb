' Builds simplified-layout eSocial event objects for one employer and queues them in the batch
' held by mGuia, the state that every class here reaches through XmlEventoBase. Each class
' overrides GerarXml, which creates the batch manager for either the periodic or the table group
' and then calls a private GerarRegistro. GerarRegistro may read the Empresas table and may show a
' dialog that can cancel the run. It then calls mGuia.CriarDbEvento, fills the generated classes,
' and ends with GerenciadorLote.AdicionarEvento. That order is required: the event Id is read from
' mGuia.DbEvento, and the batch must exist before anything is added to it.
Imports Welralix.DAL
Imports Welralix.Sped.Esocial

Namespace VersaoSimplificada

    ''' <summary>
    ''' Produces an event whose payload is infoSubstPatr, infoAtivConcom or both, chosen from the
    ''' company's TipoDesoneracao and ClassificacaoTrib; when neither applies, nothing is queued.
    ''' </summary>
    Friend Class Xml1280
        Inherits XmlEventoBase

        Protected Overrides Function GerarXml() As Boolean
            ' Only Filtro(0) is used below. An empty filter returns False with a user message,
            ' while later failures inside GerarRegistro return False without setting any message.
            If mGuia.Filtro.Count = 0 Then
                mGuia.MsgRotinaCriacaoXml = "Não há informações complementares do empregador para enviar."
                Return False
            End If

            ' The batch manager has to exist before GerarRegistro runs, because its last step adds
            ' the event to mGuia.GerenciadorLote.
            mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosPeriodicos)
            Return GerarRegistro(mGuia.Filtro(0))
        End Function

        Private Function GerarRegistro(item As ItemFiltro) As Boolean
            ' The LEFT JOIN keeps the company row even when no EmpresaMesCorrente row matches; the
            ' substitution indicator and both revenue columns then come back empty.
            Dim rst = MyApp.db.ExecuteDataSet("SELECT e.ClassificacaoTrib, e.TipoDesoneracao, emc.IndSubstPatronal, emc.ReceitaSemBeneficio, emc.ReceitaComBeneficio" &
                                               " FROM Empresas AS e" &
                                               " LEFT JOIN EmpresaMesCorrente AS emc ON emc.Empresa = e.Empresa" &
                                               String.Format(" WHERE e.Empresa = {0}", mGuia.CodEmpresaRepresentante), True, Nothing)
            ' No company row means no dialog, no DbEvento record and no event.
            If rst.RecordCount = 0 Then
                Return False
            End If

            Dim TipoDesoneracao As Byte = rst("TipoDesoneracao")
            Dim ClassificacaoTrib As String = rst("ClassificacaoTrib")

            ' These are two independent flags: either one is enough to continue, and each later
            ' decides whether its own block is added. Example: TipoDesoneracao 1 with
            ' ClassificacaoTrib "01" yields only infoSubstPatr; 0 with "03" yields only
            ' infoAtivConcom; 1 with "03" yields both. The comparison is on the exact text, so "3"
            ' would not match.
            Dim TemDesoneracao = (TipoDesoneracao = 1)
            Dim PossuiTributacaoContribuicao = (ClassificacaoTrib = "03")

            If Not TemDesoneracao AndAlso Not PossuiTributacaoContribuicao Then
                Return False
            End If

            Dim ReceitaSemBeneficio As Decimal = rst("ReceitaSemBeneficio")
            Dim ReceitaComBeneficio As Decimal = rst("ReceitaComBeneficio")
            ' These three start at zero and are handed to the dialog along with the revenues;
            ' whatever values they hold after the call are the ones written into the event.
            Dim PercentualSubstituicaoAcessoria As Decimal
            Dim FatorSalariosMes As Decimal
            Dim Fator13salario As Decimal
            Dim dlg As New S1280Personalizado()
            ' Cancelling returns before CriarDbEvento, so a cancelled run leaves no database event
            ' behind.
            If Not dlg.ExibirDialogo(TemDesoneracao, PossuiTributacaoContribuicao,
                             ReceitaSemBeneficio, ReceitaComBeneficio,
                             PercentualSubstituicaoAcessoria,
                             FatorSalariosMes, Fator13salario) Then
                Return False
            End If

            Dim pEventoSocial As New Welralix.Sped.Esocial.VersaoSimplificada.S1280.eSocial()

            ' The indicator depends on whether the routine is annual, and the period string is
            ' derived from that indicator; both go into the DbEvento and into ideEvento.
            Dim IndApuracao = FolhaHelper.IndicativoPeriodoApuracao(item.RotinaAnual)
            Dim PeriodoApur = FolhaHelper.PeriodoApuracao(IndApuracao)
            mGuia.CriarDbEvento(mGuia.CodEmpresaRepresentante, FolhaHelper.DescRegistro(mGuia, item.RotinaAnual), PeriodoApur, IndApuracao, 0)
            pEventoSocial.evtInfoComplPer = New Welralix.Sped.Esocial.VersaoSimplificada.S1280.eSocialEvtInfoComplPer()
            ' Read after CriarDbEvento so that the XML Id belongs to the record just created.
            pEventoSocial.evtInfoComplPer.Id = mGuia.DbEvento.IdEvento
            pEventoSocial.evtInfoComplPer.ideEvento = New Welralix.Sped.Esocial.VersaoSimplificada.S1280.T_ideEvento_folha()
            ' indRetif is fixed at 1 for every event built here.
            pEventoSocial.evtInfoComplPer.ideEvento.indRetif = 1
            pEventoSocial.evtInfoComplPer.ideEvento.indApuracao = IndApuracao
            pEventoSocial.evtInfoComplPer.ideEvento.perApur = PeriodoApur
            ' Environment, emission process and application version come from the shared IdeEvento
            ' settings, the same in every class of this file.
            pEventoSocial.evtInfoComplPer.ideEvento.tpAmb = IdeEvento.Ambiente
            pEventoSocial.evtInfoComplPer.ideEvento.procEmi = IdeEvento.ProcessoEmissao
            pEventoSocial.evtInfoComplPer.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor
            pEventoSocial.evtInfoComplPer.ideEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S1280.T_ideEmpregador()
            ' Inscription type and number come from mGuia.Empregador, not from the queried row.
            pEventoSocial.evtInfoComplPer.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            pEventoSocial.evtInfoComplPer.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

            If TemDesoneracao Then
                ' This column is read only when TemDesoneracao is true, so a company that
                ' qualifies only through classification "03" never has it converted.
                Dim IndSubstPatronal As SByte = rst("IndSubstPatronal")

                ' A stored 0 means no choice was recorded, so the value is derived from the
                ' revenue without benefit as it stands after the dialog. Example:
                ' ReceitaSemBeneficio 0 gives 1, and percRedContrib is sent as 0;
                ' ReceitaSemBeneficio 1500.00 gives 2, and percRedContrib takes the percentage
                ' returned by the dialog.
                If IndSubstPatronal = 0 Then
                    If ReceitaSemBeneficio = 0 Then
                        IndSubstPatronal = 1
                    Else
                        IndSubstPatronal = 2
                    End If
                End If

                pEventoSocial.evtInfoComplPer.infoSubstPatr = New Welralix.Sped.Esocial.VersaoSimplificada.S1280.eSocialEvtInfoComplPerInfoSubstPatr()
                pEventoSocial.evtInfoComplPer.infoSubstPatr.indSubstPatr = IndSubstPatronal
                ' percRedContrib is assigned only for the values 1 and 2.
                Select Case IndSubstPatronal
                    Case 1
                        pEventoSocial.evtInfoComplPer.infoSubstPatr.percRedContrib = Helpers.ConvDec(0, 2)
                    Case 2
                        pEventoSocial.evtInfoComplPer.infoSubstPatr.percRedContrib = Helpers.ConvDec(PercentualSubstituicaoAcessoria, 2)
                    Case 3
                    Case 4
                End Select
            End If

            ' Both factors come from the dialog, and this block is added only for classification
            ' "03".
            If PossuiTributacaoContribuicao Then
                pEventoSocial.evtInfoComplPer.infoAtivConcom = New Welralix.Sped.Esocial.VersaoSimplificada.S1280.eSocialEvtInfoComplPerInfoAtivConcom()
                pEventoSocial.evtInfoComplPer.infoAtivConcom.fatorMes = Helpers.ConvDec(FatorSalariosMes, 2)
                pEventoSocial.evtInfoComplPer.infoAtivConcom.fator13 = Helpers.ConvDec(Fator13salario, 2)
            End If

            ' Pairs the finished event object with the DbEvento created above inside the batch.
            mGuia.GerenciadorLote.AdicionarEvento(pEventoSocial, mGuia.DbEvento)

            Return True
        End Function

    End Class


    ''' <summary>
    ''' Builds its event without any database lookup or dialog; only the period and the employer
    ''' identification are filled in.
    ''' </summary>
    Friend Class Xml1298
        Inherits XmlEventoBase

        Protected Overrides Function GerarXml() As Boolean
            If mGuia.Filtro.Count = 0 Then
                mGuia.MsgRotinaCriacaoXml = "Nenhum empregador para reabrir."
                Return False
            End If

            mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosPeriodicos)
            Return GerarRegistro(mGuia.Filtro(0))
        End Function

        Private Function GerarRegistro(item As ItemFiltro) As Boolean
            Dim IndApuracao = FolhaHelper.IndicativoPeriodoApuracao(item.RotinaAnual)
            Dim PeriodoApur = FolhaHelper.PeriodoApuracao(IndApuracao)
            ' The fourth argument is Nothing here, whereas Xml1280 and Xml1299 pass the apuração
            ' indicator; the indicator still goes into ideEvento below.
            mGuia.CriarDbEvento(mGuia.CodEmpresaRepresentante, FolhaHelper.DescRegistro(mGuia, item.RotinaAnual), PeriodoApur, Nothing, 0)

            Dim pEventoSocial As New Welralix.Sped.Esocial.VersaoSimplificada.S1298.eSocial()
            pEventoSocial.evtReabreEvPer = New Welralix.Sped.Esocial.VersaoSimplificada.S1298.eSocialEvtReabreEvPer()
            pEventoSocial.evtReabreEvPer.Id = mGuia.DbEvento.IdEvento
            ' Unlike Xml1280, no indRetif is assigned on this ideEvento.
            pEventoSocial.evtReabreEvPer.ideEvento = New Welralix.Sped.Esocial.VersaoSimplificada.S1298.T_ideEvento_folha_sem_retificacao()
            pEventoSocial.evtReabreEvPer.ideEvento.indApuracao = IndApuracao
            pEventoSocial.evtReabreEvPer.ideEvento.perApur = PeriodoApur
            pEventoSocial.evtReabreEvPer.ideEvento.tpAmb = IdeEvento.Ambiente
            pEventoSocial.evtReabreEvPer.ideEvento.procEmi = IdeEvento.ProcessoEmissao
            pEventoSocial.evtReabreEvPer.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor
            pEventoSocial.evtReabreEvPer.ideEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S1298.T_ideEmpregador()
            pEventoSocial.evtReabreEvPer.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            pEventoSocial.evtReabreEvPer.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

            mGuia.GerenciadorLote.AdicionarEvento(pEventoSocial, mGuia.DbEvento)

            Return True
        End Function

    End Class


    ''' <summary>
    ''' Works out which groups of events already have receipts for the period, lets the user review
    ''' the flags through a dialog, and builds the closing event from the resulting flags.
    ''' </summary>
    Friend Class Xml1299
        Inherits XmlEventoBase

        Protected Overrides Function GerarXml() As Boolean
            If mGuia.Filtro.Count = 0 Then
                mGuia.MsgRotinaCriacaoXml = "Nenhum empregador para fechar."
                Return False
            End If

            mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosPeriodicos)
            Return GerarRegistro(mGuia.Filtro(0))
        End Function

        Private Function GerarRegistro(item As ItemFiltro) As Boolean
            Dim IndApuracao = FolhaHelper.IndicativoPeriodoApuracao(item.RotinaAnual)
            Dim PeriodoApur = FolhaHelper.PeriodoApuracao(IndApuracao)
            ' The DbEvento is created before the checks and the dialog, so a cancelled dialog
            ' further down returns False after this call has already run.
            mGuia.CriarDbEvento(mGuia.CodEmpresaRepresentante, FolhaHelper.DescRegistro(mGuia, item.RotinaAnual), PeriodoApur, IndApuracao, 0)

            Dim rst As Object

            ' Each String.Format here consumes its own {0}. The {0} in the final literal is left
            ' intact and is filled later with a list of TipoEvento values. A row counts only when
            ' it matches the current Ambiente, company and competence and has a non-empty
            ' NrRecibo; TOP 1 turns the query into a simple existence check.
            Dim sqlRecibosEnviados = "SELECT TOP 1 Id FROM EsocialMsgEventos" &
                             String.Format(" WHERE Ambiente = {0}", IdeEvento.Ambiente) &
                             String.Format(" AND CodEmpresa = {0}", mGuia.CodEmpresaRepresentante) &
                             String.Format(" AND Competencia = {0}", DbHelper.FormatDBString(PeriodoApur)) &
                             " AND Len(NrRecibo) > 0 AND TipoEvento IN ({0})"

            ' A non-Nothing scalar means at least one receipted event of any listed type exists
            ' for the period.
            rst = MyApp.db.ExecuteScalar(String.Format(sqlRecibosEnviados, "1200, 2299, 2399"))
            Dim EventosRemuneracaoEnviados As Boolean = rst IsNot Nothing

            Dim EventosPagtoEnviados As Boolean
            ' For the annual routine this flag is forced to False and no query is run.
            If item.RotinaAnual Then
                EventosPagtoEnviados = False
            Else
                rst = MyApp.db.ExecuteScalar(String.Format(sqlRecibosEnviados, "1210"))
                EventosPagtoEnviados = rst IsNot Nothing
            End If

            ' Looks for a receipted event of type 1280, the same number that the Xml1280 class in
            ' this file carries.
            rst = MyApp.db.ExecuteScalar(String.Format(sqlRecibosEnviados, "1280"))
            Dim CompInfoEnviadas As Boolean = rst IsNot Nothing

            ' OBS 1: não verifica o movimento da Contribuição Seg. Social Substituída, pois agora o Esocial deve validar apenas se 
            ' existir movimento no sistema
            ' OBS 2: o evento de folha não está mais sendo exigido porque existe o evento S-1300
            Dim ClassificacaoTrib = MyApp.db.ExecuteScalar(String.Format("SELECT ClassificacaoTrib FROM Empresas WHERE Empresa = {0}", mGuia.CodEmpresaRepresentante))
            ' TransDctfWeb becomes True only when the competence AnoMes is at least 202110 and
            ' ClassificacaoTrib converts to 4 with Val. Example: "04" gives 4 and sets the flag;
            ' "03" gives 3 and leaves it False; a Nothing result from the query also leaves it
            ' False.
            Dim TransDctfWeb As Boolean
            If MyApp.Competencia.AnoMes >= 202110 Then
                If ClassificacaoTrib IsNot Nothing AndAlso Val(ClassificacaoTrib) = 4 Then
                    TransDctfWeb = True
                End If
            End If

            ' These two are never queried: they start False and are passed to the dialog as they
            ' are.
            Dim EventosComProdEnviados As Boolean
            Dim EventosContratAvNPEnviados As Boolean
            ' The dialog receives all six flags; if it returns False, nothing is queued.
            Dim dlg As New S1299Personalizado_vS1()
            If Not dlg.ExibirDialogo(EventosRemuneracaoEnviados, EventosPagtoEnviados,
                                 EventosComProdEnviados, EventosContratAvNPEnviados, CompInfoEnviadas, TransDctfWeb) Then
                Return False
            End If
            Dim pEventoSocial As New Welralix.Sped.Esocial.VersaoSimplificada.S1299.eSocial()
            pEventoSocial.evtFechaEvPer = New Welralix.Sped.Esocial.VersaoSimplificada.S1299.eSocialEvtFechaEvPer()
            pEventoSocial.evtFechaEvPer.Id = mGuia.DbEvento.IdEvento
            pEventoSocial.evtFechaEvPer.ideEvento = New Welralix.Sped.Esocial.VersaoSimplificada.S1299.T_ideEvento_folha_sem_retificacao()
            pEventoSocial.evtFechaEvPer.ideEvento.indApuracao = IndApuracao
            pEventoSocial.evtFechaEvPer.ideEvento.perApur = PeriodoApur
            pEventoSocial.evtFechaEvPer.ideEvento.tpAmb = IdeEvento.Ambiente
            pEventoSocial.evtFechaEvPer.ideEvento.procEmi = IdeEvento.ProcessoEmissao
            pEventoSocial.evtFechaEvPer.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor
            pEventoSocial.evtFechaEvPer.ideEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S1299.T_ideEmpregador()
            pEventoSocial.evtFechaEvPer.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            pEventoSocial.evtFechaEvPer.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo
            pEventoSocial.evtFechaEvPer.infoFech = New Welralix.Sped.Esocial.VersaoSimplificada.S1299.eSocialEvtFechaEvPerInfoFech()
            ' Each flag is converted with ConvBoolEnum, so the event reflects the flag values as
            ' they stand after the dialog call.
            pEventoSocial.evtFechaEvPer.infoFech.evtRemun = Helpers.ConvBoolEnum(EventosRemuneracaoEnviados)
            pEventoSocial.evtFechaEvPer.infoFech.evtPgtos = Helpers.ConvBoolEnum(EventosPagtoEnviados)
            pEventoSocial.evtFechaEvPer.infoFech.evtComProd = Helpers.ConvBoolEnum(EventosComProdEnviados)
            pEventoSocial.evtFechaEvPer.infoFech.evtContratAvNP = Helpers.ConvBoolEnum(EventosContratAvNPEnviados)
            pEventoSocial.evtFechaEvPer.infoFech.evtInfoComplPer = Helpers.ConvBoolEnum(CompInfoEnviadas)
            ' transDCTFWeb is assigned only when the flag is True; otherwise the property keeps
            ' the generated class's default.
            If TransDctfWeb Then
                pEventoSocial.evtFechaEvPer.infoFech.transDCTFWeb = Helpers.ConvBool(TransDctfWeb)
            End If
            ' naoValid is always sent as S, and setting naoValidSpecified is what makes the XML
            ' serializer emit this optional element.
            pEventoSocial.evtFechaEvPer.infoFech.naoValid = Welralix.Sped.Esocial.VersaoSimplificada.S1299.TS_sim_nao.S
            pEventoSocial.evtFechaEvPer.infoFech.naoValidSpecified = True
            mGuia.GerenciadorLote.AdicionarEvento(pEventoSocial, mGuia.DbEvento)

            Return True
        End Function

    End Class


    ''' <summary>
    ''' Builds the employer table event as an inclusion, change or exclusion according to
    ''' item.TipoOperacao, taking the cadastral data from the Empresas row.
    ''' </summary>
    Friend Class Xml1000
        Inherits XmlEventoBase

        Protected Overrides Function GerarXml() As Boolean
            If mGuia.Filtro.Count = 0 Then
                mGuia.MsgRotinaCriacaoXml = "Nenhuma empresa para enviar."
                Return False
            End If

            ' This event goes into the table-events group, not the periodic group used by the
            ' classes above.
            mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosTabela)
            Return GerarRegistro(mGuia.Filtro(0))
        End Function

        Private Function GerarRegistro(item As ItemFiltro) As Boolean
            ' The company is looked up by item.IdRegistroWelralix, while ideEmpregador comes from
            ' mGuia.Empregador.
            Dim sql = "SELECT * FROM Empresas" & String.Format(" WHERE Empresa = {0}", item.IdRegistroWelralix)
            Dim rst As IRecordset = MyApp.db.ExecuteDataSet(sql, True, Nothing)

            If rst.RecordCount = 0 Then
                Return False
            End If

            ' A True result only adds indTribFolhaPisPasep further down; False leaves that element
            ' out.
            Dim CalcularPIS = CBool(MyApp.db.ExecuteScalar("SELECT CalcularPIS FROM EmpresaMesCorrente" &
                                                            String.Format(" WHERE Empresa = {0}", item.IdRegistroWelralix)))

            ' The DbEvento key is the company code. The description pads that code to three digits
            ' (7 becomes "007") and adds the company name. The period is item.TabIniValid, the
            ' same value written to iniValid below.
            mGuia.CriarDbEvento(rst.FieldVal("Empresa"), TabHelper.DescRegistro("Empresa", String.Format("{0:000}", rst.FieldVal("Empresa")), rst.FieldVal("Nome"), item, Nothing), item.TabIniValid, Nothing, 0)

            Dim pEventoSocial As New Welralix.Sped.Esocial.VersaoSimplificada.S1000.eSocial()
            pEventoSocial.evtInfoEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.eSocialEvtInfoEmpregador()
            pEventoSocial.evtInfoEmpregador.Id = mGuia.DbEvento.IdEvento
            pEventoSocial.evtInfoEmpregador.ideEvento = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.T_ideEvento_exclusao()
            pEventoSocial.evtInfoEmpregador.ideEvento.tpAmb = IdeEvento.Ambiente
            pEventoSocial.evtInfoEmpregador.ideEvento.procEmi = IdeEvento.ProcessoEmissao
            pEventoSocial.evtInfoEmpregador.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor

            pEventoSocial.evtInfoEmpregador.ideEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.eSocialEvtInfoEmpregadorIdeEmpregador()
            pEventoSocial.evtInfoEmpregador.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            pEventoSocial.evtInfoEmpregador.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

            pEventoSocial.evtInfoEmpregador.infoEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.eSocialEvtInfoEmpregadorInfoEmpregador()

            ' Inclusion and change fill identical infoCadastro data, while exclusion carries only
            ' the validity period.
            If item.TipoOperacao = XmlTipoOperacaoEvento.Inclusão Then
                Dim inclusao = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.eSocialEvtInfoEmpregadorInfoEmpregadorInclusao()
                pEventoSocial.evtInfoEmpregador.infoEmpregador.Item = inclusao
                inclusao.idePeriodo = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.T_idePeriodo()
                inclusao.idePeriodo.iniValid = item.TabIniValid
                inclusao.infoCadastro = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.T_infoCadastro()
                inclusao.infoCadastro.classTrib = Helpers.ConvStr(rst.FieldVal("ClassificacaoTrib"))

                ' The cooperative and construction indicators are sent only for CNPJ employers;
                ' for any other inscription type the Specified flags stay False and the serializer
                ' omits both.
                If mGuia.Empregador.TipoInscricao = TiposInscricao.CNPJ Then
                    inclusao.infoCadastro.indCoop = CInt(rst.FieldVal("TipoCooperativa"))
                    inclusao.infoCadastro.indCoopSpecified = True
                    inclusao.infoCadastro.indConstr = CInt(rst.FieldVal("TipoConstrutora"))
                    inclusao.infoCadastro.indConstrSpecified = True
                End If

                inclusao.infoCadastro.indDesFolha = rst.FieldVal("TipoDesoneracao")
                ' Val reads the leading number of the classification text, so "07" and "7" both
                ' give 7. indOpcCP is sent only for classification 7 or 21 and only when
                ' TribProdutorRural is non-zero: "21" with TribProdutorRural 2 sends 2, while "21"
                ' with 0 omits the element.
                Dim aux As Double = Val(rst.FieldVal("ClassificacaoTrib"))
                If aux = 7 OrElse aux = 21 Then
                    If Not Val(rst.FieldVal("TribProdutorRural")) = 0 Then
                        inclusao.infoCadastro.indOpcCP = rst.FieldVal("TribProdutorRural")
                        inclusao.infoCadastro.indOpcCPSpecified = True
                    End If
                End If
                inclusao.infoCadastro.indOptRegEletron = rst.FieldVal("TipoRegEletronico")
                ' When CalcularPIS is False, indTribFolhaPisPasep is left unassigned.
                If CalcularPIS Then
                    inclusao.infoCadastro.indTribFolhaPisPasep = Helpers.ConvBool(True)
                End If

                ' O ESocial não valida, na fase de amadurecimento, pois exige o preenchimento do dadosIsencao
                If inclusao.infoCadastro.classTrib = "80" Then ' Entidade beneficente de assistência social
                    ' The four exemption fields are copied directly from the row, and this branch
                    ' runs only when ConvStr produced exactly the text "80".
                    inclusao.infoCadastro.dadosIsencao = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.T_infoCadastroDadosIsencao()
                    inclusao.infoCadastro.dadosIsencao.ideMinLei = rst.FieldVal("IsencaoMinisterioLei")
                    inclusao.infoCadastro.dadosIsencao.nrCertif = rst.FieldVal("IsencaoNrCertif")
                    inclusao.infoCadastro.dadosIsencao.dtEmisCertif = rst.FieldVal("IsencaoDtEmissaoCertif")
                    inclusao.infoCadastro.dadosIsencao.dtVencCertif = rst.FieldVal("IsencaoDtVencimentoCertif")
                End If

            ElseIf item.TipoOperacao = XmlTipoOperacaoEvento.Alteração Then
                ' This follows the same mapping as the inclusion branch, so any change to one
                ' branch must be repeated in the other to keep the two in step.
                Dim alteracao = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.eSocialEvtInfoEmpregadorInfoEmpregadorAlteracao()
                pEventoSocial.evtInfoEmpregador.infoEmpregador.Item = alteracao
                alteracao.idePeriodo = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.T_idePeriodo()
                alteracao.idePeriodo.iniValid = item.TabIniValid
                alteracao.infoCadastro = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.T_infoCadastro()
                alteracao.infoCadastro.classTrib = Helpers.ConvStr(rst.FieldVal("ClassificacaoTrib"))

                If mGuia.Empregador.TipoInscricao = TiposInscricao.CNPJ Then
                    alteracao.infoCadastro.indCoop = CInt(rst.FieldVal("TipoCooperativa"))
                    alteracao.infoCadastro.indCoopSpecified = True
                    alteracao.infoCadastro.indConstr = CInt(rst.FieldVal("TipoConstrutora"))
                    alteracao.infoCadastro.indConstrSpecified = True
                End If

                alteracao.infoCadastro.indDesFolha = rst.FieldVal("TipoDesoneracao")
                Dim aux As Double = Val(rst.FieldVal("ClassificacaoTrib"))
                If aux = 7 OrElse aux = 21 Then
                    If Not Val(rst.FieldVal("TribProdutorRural")) = 0 Then
                        alteracao.infoCadastro.indOpcCP = rst.FieldVal("TribProdutorRural")
                        alteracao.infoCadastro.indOpcCPSpecified = True
                    End If
                End If
                alteracao.infoCadastro.indOptRegEletron = rst.FieldVal("TipoRegEletronico")
                If CalcularPIS Then
                    alteracao.infoCadastro.indTribFolhaPisPasep = Helpers.ConvBool(True)
                End If
                ' O ESocial não valida, na fase de amadurecimento, pois exige o preenchimento do dadosIsencao
                If alteracao.infoCadastro.classTrib = "80" Then ' Entidade beneficente de assistência social
                    alteracao.infoCadastro.dadosIsencao = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.T_infoCadastroDadosIsencao()
                    alteracao.infoCadastro.dadosIsencao.ideMinLei = rst.FieldVal("IsencaoMinisterioLei")
                    alteracao.infoCadastro.dadosIsencao.nrCertif = rst.FieldVal("IsencaoNrCertif")
                    alteracao.infoCadastro.dadosIsencao.dtEmisCertif = rst.FieldVal("IsencaoDtEmissaoCertif")
                    alteracao.infoCadastro.dadosIsencao.dtVencCertif = rst.FieldVal("IsencaoDtVencimentoCertif")
                End If

            ElseIf item.TipoOperacao = XmlTipoOperacaoEvento.Exclusão Then
                ' Exclusion needs only iniValid from item.TabIniValid; no infoCadastro is built.
                Dim exclusao = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.eSocialEvtInfoEmpregadorInfoEmpregadorExclusao()
                pEventoSocial.evtInfoEmpregador.infoEmpregador.Item = exclusao
                exclusao.idePeriodo = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.T_idePeriodo()
                exclusao.idePeriodo.iniValid = item.TabIniValid
            End If

            mGuia.GerenciadorLote.AdicionarEvento(pEventoSocial, mGuia.DbEvento)

            Return True
        End Function
    End Class


    ''' <summary>
    ''' Builds a fixed inclusion for the employer with classTrib "00" and zero indicators, valid
    ''' from the selected employer's start date, without reading the filter.
    ''' </summary>
    Friend Class Xml1000Remover
        Inherits XmlEventoBase

        Protected Overrides Function GerarXml() As Boolean
            ' There is no empty-filter check here; the run depends only on the company row
            ' existing.
            mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosTabela)

            Return GerarRegistro()
        End Function

        Private Function GerarRegistro() As Boolean
            ' The row is read only to confirm that the company exists; none of its columns are
            ' used below.
            Dim sql = "SELECT * FROM Empresas" & " WHERE Empresa = " & mGuia.CodEmpresaRepresentante
            Dim rst As IRecordset = MyApp.db.ExecuteDataSet(sql, True, Nothing)

            If rst.RecordCount = 0 Then
                Return False
            End If

            ' The DbEvento gets a zero key and an empty description and period, whereas the other
            ' classes pass the company and the period.
            mGuia.CriarDbEvento(0, String.Empty, String.Empty, Nothing, 0)

            Dim pEventoSocial As New Welralix.Sped.Esocial.VersaoSimplificada.S1000.eSocial()
            pEventoSocial.evtInfoEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.eSocialEvtInfoEmpregador()
            pEventoSocial.evtInfoEmpregador.Id = mGuia.DbEvento.IdEvento
            pEventoSocial.evtInfoEmpregador.ideEvento = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.T_ideEvento_exclusao()
            pEventoSocial.evtInfoEmpregador.ideEvento.tpAmb = IdeEvento.Ambiente
            pEventoSocial.evtInfoEmpregador.ideEvento.procEmi = IdeEvento.ProcessoEmissao
            pEventoSocial.evtInfoEmpregador.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor

            pEventoSocial.evtInfoEmpregador.ideEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.eSocialEvtInfoEmpregadorIdeEmpregador()
            pEventoSocial.evtInfoEmpregador.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            pEventoSocial.evtInfoEmpregador.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

            pEventoSocial.evtInfoEmpregador.infoEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.eSocialEvtInfoEmpregadorInfoEmpregador()

            Dim inclusao = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.eSocialEvtInfoEmpregadorInfoEmpregadorInclusao()
            pEventoSocial.evtInfoEmpregador.infoEmpregador.Item = inclusao
            inclusao.idePeriodo = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.T_idePeriodo()
            ' iniValid comes from the selected employer's DtInicioObrigatoriedadeEsocial,
            ' converted by ConvDtPeriodo, rather than from a filter item.
            inclusao.idePeriodo.iniValid = Helpers.ConvDtPeriodo(MyApp.EmpregadorSelecionado.DtInicioObrigatoriedadeEsocial)
            inclusao.infoCadastro = New Welralix.Sped.Esocial.VersaoSimplificada.S1000.T_infoCadastro()
            ' These cadastral values are constants, not columns taken from rst.
            inclusao.infoCadastro.classTrib = "00"
            inclusao.infoCadastro.indDesFolha = 0
            inclusao.infoCadastro.indOptRegEletron = 0

            mGuia.GerenciadorLote.AdicionarEvento(pEventoSocial, mGuia.DbEvento)

            Return True
        End Function
    End Class

End Namespace
