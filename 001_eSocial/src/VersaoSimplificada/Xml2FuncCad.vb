' Builds the eSocial non-periodic worker events (evtAdmPrelim, evtAdmissao, evtAltCadastral,
' evtAltContratual, evtTSVInicio and evtTSVAltContr) as typed object trees filled from the
' employee tables, and queues each one in the batch manager. GerarXml first loads the two
' pro-labore salary codes into shared fields and creates the batch manager for the non-periodic
' group. It then walks mGuia.Filtro, and GerarRegistroAdequado re-reads each employee and
' dispatches on mGuia.TipoEvento to one GerarRegistro builder. Every builder reads its related
' rows, calls mGuia.CriarDbEvento so that mGuia.DbEvento.IdEvento exists, fills the tree and hands
' it to AdicionarEvento. The first builder that returns False stops the whole run.
Namespace VersaoSimplificada
    Partial Friend Class Xml2FuncCad
        Inherits XmlEventoBase

        ''' <summary>
        ''' Launch code that ObterSalario uses for the pro-labore salary type, copied from
        ''' MonitorCodigos.CodProLab1 each time GerarXml starts. It is Shared so the Shared
        ''' ObterSalario can read it. Its value therefore outlives one run and is common to every
        ''' instance; before the first GerarXml it is the Short default 0.
        ''' </summary>
        Private Shared _codSalarioProLabore As Short
        ''' <summary>
        ''' Launch code for the autonomo salary type, copied from MonitorCodigos.CodProLab2 by
        ''' GerarXml. It follows the same Shared lifetime rules as _codSalarioProLabore.
        ''' </summary>
        Private Shared _codSalarioAutonomo As Short

        ''' <summary>
        ''' Picks a launch code from the salary type, then returns the Valor stored in
        ''' FuncionarioLancamentos for that employee and code. Every builder calls it for vrSalFx,
        ''' so GerarXml must have loaded the two shared codes before any builder runs. Example: an
        ''' employee whose type is qiAutonomo is looked up under CodProLab2; an hourly or monthly
        ''' type is looked up under code 1.
        ''' </summary>
        Private Shared Function ObterSalario(funcId As Integer, tpSalario As Short) As Decimal
            Dim codigo As Short

            Select Case tpSalario
                Case MainShared.ETipoSalario.qiProLabore
                    codigo = _codSalarioProLabore
                Case MainShared.ETipoSalario.qiAutonomo
                    codigo = _codSalarioAutonomo
                Case Else
                    ' Every salary type other than the two pro-labore kinds shares launch code 1.
                    codigo = 1
            End Select

            ' TOP 1 has no ORDER BY, so when several rows share the same employee and code, the
            ' database decides which Valor comes back.
            Dim valor As Object = MyApp.db.ExecuteScalar("SELECT TOP 1 Valor FROM FuncionarioLancamentos" &
                                                         $" WHERE FuncionarioID = {funcId}" &
                                                         $" AND Codigo = {codigo}")
            ' ExecuteScalar gives Nothing when no row matches, and If turns that into 0D. A worker
            ' with no launch therefore gets vrSalFx 0.00, and in the S-2300 and S-2306 builders
            ' the remuneracao block is then dropped for most categories.
            Return CDec(If(valor, 0D))
        End Function

        ''' <summary>
        ''' Decides whether the worker is away on the date eSocial starts covering them and returns
        ''' the start and reason through the ByRef arguments. The reference date is the later of
        ''' dtTransf and the employer's non-periodic start. Workers flagged Afastado are tested
        ''' against their own leave fields; all others are tested against their last vacation period
        ''' in FuncionarioFerias. The function is True only when the absence began strictly before
        ''' the reference date and had not ended before it.
        ''' </summary>
        Private Function Afastado(func As IRecordset,
                                  dtTransf As Date,
                                  ByRef dtAfastamento As Date,
                                  ByRef codMotAfast As String) As Boolean
            ' Outputs are reset first, so a False result always leaves the 1900 placeholder date
            ' and an empty reason; callers use them only when the result is True.
            dtAfastamento = #1/1/1900#
            codMotAfast = ""

            ' Example: if the transfer happened after the employer's non-periodic start, the
            ' transfer date is the reference; otherwise the employer's start is. GerarRegistro2300
            ' passes the placeholder 1900 date, so for it the employer's start always wins.
            Dim dtInicioEsocial As Date = If(dtTransf > mGuia.Empregador.DtInicioEsocialNaoPeriodicos,
                dtTransf, mGuia.Empregador.DtInicioEsocialNaoPeriodicos)

            'Se o status do trabalhador no eSocial for de "em afastamento" (trabalhador de férias, licença etc)
            If CInt(func.FieldVal("Atividade")) = Atividade.Afastado Then
                ' A leave that begins on or after the reference date is outside this check and is
                ' not reported as a current absence.
                If CDate(func.FieldVal("AfastamentoInicio")) >= dtInicioEsocial Then Return False

                ' An empty end date (TemData False) means the leave is still open, so it counts.
                ' Only a filled end date that falls before the reference date excludes it.
                If DataHora.TemData(CDate(func.FieldVal("AfastamentoFim"))) AndAlso
                    CDate(func.FieldVal("AfastamentoFim")) < dtInicioEsocial Then
                    Return False
                End If

                ' The leave's own start date and reason code are returned unchanged.
                dtAfastamento = CDate(func.FieldVal("AfastamentoInicio"))
                codMotAfast = Welralix.Sped.Esocial.Helpers.ConvStr(func.FieldVal("CodMotAfast"))

            Else
                ' The vacation row is read without an EOF check, so this branch expects every
                ' non-absent employee to have a FuncionarioFerias row.
                Dim rsFerias = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioFerias WHERE FuncionarioID = {func.FieldVal("FuncionarioID")}",
                                                       True,
                                                       Nothing)
                ' Same window test as the leave branch, but on the last vacation period. It is
                ' True only for start < reference <= end. A period that ends exactly on the
                ' reference date still counts as ongoing.
                If CDate(rsFerias.Item("UltPerFerIni")) >= dtInicioEsocial Then Return False
                If CDate(rsFerias.Item("UltPerFerFim")) < dtInicioEsocial Then Return False

                dtAfastamento = CDate(rsFerias.Item("UltPerFerIni"))
                codMotAfast = "15" 'Férias
            End If

            Return True
        End Function

        ''' <summary>
        ''' Marks the HistCargosSalarios row whose salary change is being sent. When Motivo does not
        ''' mention 2206, the suffix " [S-2206 enviando]" is appended; otherwise "2206 falhou"
        ''' becomes "2206 enviando". The recordset is opened with False and the key column, unlike
        ''' the read-only True/Nothing calls elsewhere, because this method edits and updates it.
        ''' </summary>
        Private Sub CovidAtualizarHistCargosSalarios(idHistCargosSalarios As Integer)
            Dim rsHist = MyApp.db.ExecuteDataSet("SELECT * FROM HistCargosSalarios" &
                                                 $" WHERE HistCargosSalariosID = {idHistCargosSalarios}",
                                                 False,
                                                 "HistCargosSalariosID")
            ' A history id with no row is ignored silently.
            If rsHist.EOF Then Return

            Dim Motivo As String = CStr(rsHist.Item("Motivo"))
            ' Example: "Reajuste" becomes "Reajuste [S-2206 enviando]", and "Reajuste [S-2206
            ' falhou]" becomes "Reajuste [S-2206 enviando]". Text that already says "enviando", or
            ' any other wording containing 2206, is left as is.
            If Motivo.IndexOf("2206") < 0 Then
                Motivo &= " [S-2206 enviando]"
            Else
                Motivo = Motivo.Replace("2206 falhou",
                                        "2206 enviando")
            End If

            ' The write happens only when the text changed, so repeated calls on the same row
            ' cause no further updates.
            If Motivo <> CStr(rsHist.Item("Motivo")) Then
                rsHist.Edit()
                rsHist.Item("Motivo") = Motivo
                rsHist.Update(False)
            End If
        End Sub

        ''' <summary>
        ''' Entry point of the generation. An empty filter sets the user message and returns False
        ''' without touching the database. Otherwise the salary codes and the batch manager are
        ''' prepared before the first item, because every builder relies on both. The loop ends at
        ''' the first item that fails; events already added stay in the batch manager.
        ''' </summary>
        Protected Overrides Function GerarXml() As Boolean
            If mGuia.Filtro.Count = 0 Then
                mGuia.MsgRotinaCriacaoXml = "Nenhum funcionário para enviar."
                Return False
            End If

            ' One MonitorCodigos row is read per run and its two codes go into the shared fields.
            ' The Using block disposes the recordset right after the copy.
            Using rs = MyApp.db.ExecuteDataSet("SELECT CodProLab1, CodProLab2 FROM MonitorCodigos", True, Nothing)
                _codSalarioProLabore = CShort(rs.Item("CodProLab1"))
                _codSalarioAutonomo = CShort(rs.Item("CodProLab2"))
            End Using

            ' The batch manager has to exist here, because each builder ends with
            ' mGuia.GerenciadorLote.AdicionarEvento.
            mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosNaoPeriodicos)

            ' Items are processed in filter order. A False result returns immediately, so later
            ' items in the filter are not generated in that run.
            For Each rItem In mGuia.Filtro
                If Not GerarRegistroAdequado(rItem) Then Return False
            Next

            Return True
        End Function

        ''' <summary>
        ''' Re-reads the employee row for the filter item and picks the builder for the event type
        ''' being generated. It returns False when the employee no longer exists or the event type
        ''' has no builder, and either case stops GerarXml. Otherwise it returns whatever the
        ''' builder returns, and every builder shown returns True once it completes.
        ''' </summary>
        Private Function GerarRegistroAdequado(item As ItemFiltro) As Boolean
            'Verificar se ainda existe o funcionário ou obra na tabela
            Dim rsFunc = MyApp.db.ExecuteDataSet("SELECT * FROM Funcionarios" &
                                                 $" WHERE FuncionarioID = {item.IdRegistroWelralix}",
                                                 True,
                                                 Nothing)
            ' An employee deleted after the filter was built stops the run instead of being
            ' skipped.
            If rsFunc.RecordCount = 0 Then Return False

            ' All builders share the (ItemFiltro, IRecordset) signature, so the chosen one can be
            ' held in a single delegate and called in one place.
            Dim proc As Func(Of ItemFiltro, IRecordset, Boolean)
            Select Case mGuia.TipoEvento
                ' The InicioNaoPeriodicos event type is served by the evtAdmPrelim builder.
                Case EsocialTipoEvento.InicioNaoPeriodicos
                    proc = AddressOf GerarRegistro2190
                Case EsocialTipoEvento.S2200
                    proc = AddressOf GerarRegistro2200
                Case EsocialTipoEvento.S2205
                    proc = AddressOf GerarRegistro2205
                Case EsocialTipoEvento.S2206
                    proc = AddressOf GerarRegistro2206
                Case EsocialTipoEvento.S2300
                    proc = AddressOf GerarRegistro2300
                Case EsocialTipoEvento.S2306
                    proc = AddressOf GerarRegistro2306
                Case Else
                    ' Any other event type leaves the delegate empty, and the check below turns
                    ' that into False.
                    proc = Nothing
            End Select

            If proc Is Nothing Then Return False

            ' The already-open employee recordset is passed on, so builders read its fields
            ' without querying Funcionarios again.
            Return proc.Invoke(item, rsFunc)
        End Function

        ''' <summary>
        ''' Builds evtAdmPrelim from the employee row and the CPF in FuncionarioDocumentos. The
        ''' event period is the admission month. natAtividade is added for four categories, and the
        ''' CTPS block for category groups 1 and 3. This builder is the only one besides evtAdmissao
        ''' that honours item.Retificacao.
        ''' </summary>
        Private Function GerarRegistro2190(item As ItemFiltro, func As IRecordset) As Boolean
            Dim funcID As Integer = CInt(func.FieldVal("FuncionarioID"))
            ' The salary is read before the event row is created; it is only used later in the
            ' CTPS block.
            Dim wSalario As Decimal = ObterSalario(funcID, CShort(func.FieldVal("TipoSalario")))
            Dim indRetif As Welralix.Sped.Esocial.IndiceRetificacao = Welralix.Sped.Esocial.IndiceRetificacao.Original
            Dim nrRecibo As String = Nothing

            ' For a rectification, indRetif and the previous receipt come from the filter item.
            ' Otherwise nrRecibo stays Nothing and is passed through ConvStr as is.
            If item.Retificacao Then
                indRetif = Welralix.Sped.Esocial.IndiceRetificacao.Retificacao
                nrRecibo = item.NrReciboEvento
            End If

            Dim rsDocs As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT CPF FROM FuncionarioDocumentos WHERE FuncionarioID = {funcID}",
                                                                    True,
                                                                    Nothing)
            ' CriarDbEvento must run before mGuia.DbEvento is read on the next lines, because it
            ' sets the event whose IdEvento becomes the XML Id. The period is taken from the
            ' admission date with monthly apuration.
            mGuia.CriarDbEvento(item.IdRegistroWelralix,
                                FuncHelper.DescRegistro(func, True, Nothing),
                                Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(CDate(func.FieldVal("Admissao"))),
                                FolhaHelper.IndApuracao.Mensal,
                                0)

            Dim eSocialFunc = New Welralix.Sped.Esocial.VersaoSimplificada.S2190.eSocial()

            eSocialFunc.evtAdmPrelim = New Welralix.Sped.Esocial.VersaoSimplificada.S2190.eSocialEvtAdmPrelim()
            ' The object's Id is the one generated for the database event, which ties the queued
            ' XML to its DbEvento row.
            eSocialFunc.evtAdmPrelim.Id = mGuia.DbEvento.IdEvento

            eSocialFunc.evtAdmPrelim.ideEvento = New Welralix.Sped.Esocial.VersaoSimplificada.S2190.T_ideEvento_trab_admissao()
            eSocialFunc.evtAdmPrelim.ideEvento.indRetif = indRetif
            eSocialFunc.evtAdmPrelim.ideEvento.nrRecibo = Welralix.Sped.Esocial.Helpers.ConvStr(nrRecibo)
            ' Environment, emission process and application version come from the shared IdeEvento
            ' settings, so every builder in this class stamps the same values.
            eSocialFunc.evtAdmPrelim.ideEvento.tpAmb = Welralix.Sped.Esocial.IdeEvento.Ambiente
            eSocialFunc.evtAdmPrelim.ideEvento.procEmi = Welralix.Sped.Esocial.IdeEvento.ProcessoEmissao
            eSocialFunc.evtAdmPrelim.ideEvento.verProc = Welralix.Sped.Esocial.IdeEvento.VersaoAplicativoEmissor

            eSocialFunc.evtAdmPrelim.ideEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S2190.T_ideEmpregador()
            eSocialFunc.evtAdmPrelim.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            eSocialFunc.evtAdmPrelim.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

            eSocialFunc.evtAdmPrelim.infoRegPrelim = New Welralix.Sped.Esocial.VersaoSimplificada.S2190.eSocialEvtAdmPrelimInfoRegPrelim()
            ' Only the CPF column was selected above; a missing document row would fail here.
            eSocialFunc.evtAdmPrelim.infoRegPrelim.cpfTrab = Welralix.Sped.Esocial.Helpers.ConvStr(rsDocs.Item("CPF"))
            eSocialFunc.evtAdmPrelim.infoRegPrelim.dtNascto = CDate(func.FieldVal("Nascimento"))
            eSocialFunc.evtAdmPrelim.infoRegPrelim.dtAdm = CDate(func.FieldVal("Admissao"))
            eSocialFunc.evtAdmPrelim.infoRegPrelim.matricula = FuncHelper.MatriculaTrabalhador(func)
            eSocialFunc.evtAdmPrelim.infoRegPrelim.codCateg = FuncHelper.CodCategArquivo(func.FieldVal("CategTrabalhadorEsocial"))

            ' For categories outside this list, natAtividadeSpecified stays False and natAtividade
            ' is left unset.
            Select Case CShort(func.FieldVal("CategTrabalhadorEsocial"))
                Case 721, 722, 771, 901
                    eSocialFunc.evtAdmPrelim.infoRegPrelim.natAtividade =
                        FuncHelper.ConvNaturezaAtividade(CStr(func.FieldVal("Vinculo")))
                    eSocialFunc.evtAdmPrelim.infoRegPrelim.natAtividadeSpecified = True
            End Select

            ' GrupoCateg collapses the category code into a group, and only groups 1 and 3 get the
            ' CTPS data.
            Select Case FuncHelper.GrupoCateg(func.FieldVal("CategTrabalhadorEsocial"))
                Case 1, 3 'CLT ou celet.esp.
                    Dim tpContrato As SByte
                    Dim dtTerm As Date
                    ' DuracaoContratoTrab fills tpContrato and dtTerm by reference. Here it is
                    ' measured against Today; evtAdmissao passes Nothing and evtAltContratual
                    ' passes the alteration date.
                    FuncHelper.DuracaoContratoTrab(func, tpContrato, dtTerm, Today)

                    eSocialFunc.evtAdmPrelim.infoRegPrelim.infoRegCTPS = New Welralix.Sped.Esocial.VersaoSimplificada.S2190.eSocialEvtAdmPrelimInfoRegPrelimInfoRegCTPS()
                    eSocialFunc.evtAdmPrelim.infoRegPrelim.infoRegCTPS.CBOCargo = Welralix.Sped.Esocial.Helpers.ConvStr(func.FieldVal("CBO2002"))
                    ' ConvDec gives the salary found by ObterSalario at two decimals, for example
                    ' 1850.5 becomes 1850.50.
                    eSocialFunc.evtAdmPrelim.infoRegPrelim.infoRegCTPS.vrSalFx = Welralix.Sped.Esocial.Helpers.ConvDec(wSalario, 2)
                    eSocialFunc.evtAdmPrelim.infoRegPrelim.infoRegCTPS.undSalFixo = FuncHelper.UnidadeSalarioFixo(CShort(func.FieldVal("TipoSalario")))
                    eSocialFunc.evtAdmPrelim.infoRegPrelim.infoRegCTPS.tpContr = tpContrato
                    ' dtTerm is written only for contract type 2 with a filled end date. With type
                    ' 2 and an empty date, tpContr is 2 but dtTermSpecified stays False.
                    If tpContrato = 2 And DataHora.TemData(dtTerm) Then
                        eSocialFunc.evtAdmPrelim.infoRegPrelim.infoRegCTPS.dtTerm = dtTerm
                        eSocialFunc.evtAdmPrelim.infoRegPrelim.infoRegCTPS.dtTermSpecified = True
                    End If
            End Select

            ' The filled object goes into the batch together with the DbEvento just created;
            ' nothing is sent here.
            mGuia.GerenciadorLote.AdicionarEvento(eSocialFunc, mGuia.DbEvento)
            Return True
        End Function

        ''' <summary>
        ''' Builds evtAdmissao, the largest event. The method reads documents, address, dependents,
        ''' company, job, salary and union data, then works out the start date and the Cadini flag.
        ''' Afterwards it fills worker, contract, workplace, schedule, succession, absence and
        ''' termination blocks. Cadini decides the event period, whether matricAnt and acumCargo are
        ''' sent, and whether the termination block can appear.
        ''' </summary>
        Private Function GerarRegistro2200(item As ItemFiltro, func As IRecordset) As Boolean
            Dim funcID As Integer = CInt(func.FieldVal("FuncionarioID"))
            Dim nrRecibo As String = Nothing
            Dim indRetif As Welralix.Sped.Esocial.IndiceRetificacao = Welralix.Sped.Esocial.IndiceRetificacao.Original

            ' An item that came from the InicioNaoPeriodicos flow always keeps indRetif Original
            ' and nrRecibo Nothing, even when item.Retificacao is set.
            If item.OrigemRecibo = EsocialTipoEvento.InicioNaoPeriodicos Then
                'Admissão para prestadores de serviços
                'Se o trabalhador foi cadastrado para prestador de serviços,
                'ele não está no sistema no formato de empregados e portanto não possui um evento S-2200.
            Else
                If item.Retificacao Then
                    nrRecibo = item.NrReciboEvento
                    indRetif = Welralix.Sped.Esocial.IndiceRetificacao.Retificacao
                End If
            End If

            ' FuncionarioDocumentos feeds CPF, foreign origin, immigrant data and the deficiency
            ' code below.
            Dim rsFuncDocs As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {funcID}",
                                                                        True,
                                                                        Nothing)
            Dim rsFuncEnd As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioEndereco WHERE FuncionarioID = {funcID}",
                                                                       True,
                                                                       Nothing)
            ' This query depends on EnderecoID from rsFuncEnd, so the FuncionarioEndereco read
            ' must come first. A missing FuncionarioEndereco row would fail here, before the rsEnd
            ' EOF check is reached.
            Dim rsEnd As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM Enderecos WHERE EnderecoID = {rsFuncEnd.Item("EnderecoID")}",
                                                                   True,
                                                                   Nothing)
            Dim rsDep As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDependentes WHERE FuncionarioID = {funcID}",
                                                                   True,
                                                                   Nothing)
            ' The Empresas row supplies two different inscriptions. The Empr pair is used for the
            ' temporary-worker establishment, and the Estab pair for the general workplace.
            ' EnderecoID and NatJuridica are used further down.
            Dim rsEmp As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT TpInscEmpr, NrInscEmpr, TpInscEstab, NrInscEstab, EnderecoID, NatJuridica" &
                                                                   $" FROM Empresas WHERE Empresa = {func.FieldVal("Empresa")}",
                                                                   True,
                                                                   Nothing)
            Dim rsCargo As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT Descricao, CBO" &
                                                                     $" FROM Cargos WHERE Cargo = {func.FieldVal("CodCargo")}",
                                                                     True,
                                                                     Nothing)
            Dim wSalario As Decimal = ObterSalario(funcID, CShort(func.FieldVal("TipoSalario")))

            Dim cnpjSind As String = Nothing
            Dim mesDissidio As SByte
            ' Fills cnpjSind and mesDissidio by reference. mesDissidio 0 means no base month,
            ' and then dtBase is not sent.
            FuncHelper.ObterInfoSind(CShort(func.FieldVal("Sindicato")),
                                     CShort(func.FieldVal("Empresa")),
                                     cnpjSind,
                                     mesDissidio)

            ' The eSocial category code drives most of the optional blocks below, for example 103,
            ' 104, 106 and 111.
            Dim catTrab As Short = CShort(func.FieldVal("CategTrabalhadorEsocial"))

            Dim DataAdmissao As Date = CDate(func.FieldVal("Admissao"))
            Dim tpAdmis As SByte
            Dim tpInscAntiga As SByte
            Dim nrInscAntiga As String = Nothing
            Dim matrAntiga As String = Nothing
            Dim dtTransf As Date

            ' ConvTipoAdmissao returns tpAdmis and fills, by reference, the previous employer's
            ' inscription, the old registration and the transfer date. The sucessaoVinc block uses
            ' them, and dtTransf also enters the start-date calculation and Afastado.
            tpAdmis = FuncHelper.ConvTipoAdmissao(func.FieldVal("TipoAdmissao"),
                                                  funcID,
                                                  tpInscAntiga,
                                                  nrInscAntiga,
                                                  matrAntiga,
                                                  dtTransf)

            ' The worker's own start is the later of admission and transfer. A transfer after
            ' admission moves the start forward.
            Dim dtInicioEsocial As Date = DataAdmissao
            If dtTransf > dtInicioEsocial Then dtInicioEsocial = dtTransf

            ' Cadini is True when the worker's start comes before the employer's non-periodic
            ' start. Example: admitted earlier and never transferred gives Cadini True, and the
            ' event period is the employer's start. Admitted afterwards gives Cadini False, and
            ' the period is the worker's own start month.
            Dim Cadini As Boolean = dtInicioEsocial < mGuia.Empregador.DtInicioEsocialNaoPeriodicos
            Dim dtInicio As Date = If(Cadini, mGuia.Empregador.DtInicioEsocialNaoPeriodicos, dtInicioEsocial)

            ' Unlike the other builders, this description includes DescRetif(indRetif), so
            ' rectifications are labelled in the event record.
            mGuia.CriarDbEvento(item.IdRegistroWelralix,
                                FuncHelper.DescRegistro(func,
                                                        True,
                                                        FuncHelper.DescRetif(indRetif)),
                                Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(dtInicio),
                                FolhaHelper.IndApuracao.Mensal,
                                0)

            Dim eSocialFunc = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocial

            eSocialFunc.evtAdmissao = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissao()
            eSocialFunc.evtAdmissao.Id = mGuia.DbEvento.IdEvento

            eSocialFunc.evtAdmissao.ideEvento = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.T_ideEvento_trab_admissao()
            eSocialFunc.evtAdmissao.ideEvento.indRetif = indRetif
            eSocialFunc.evtAdmissao.ideEvento.nrRecibo = Welralix.Sped.Esocial.Helpers.ConvStr(nrRecibo)
            eSocialFunc.evtAdmissao.ideEvento.tpAmb = Welralix.Sped.Esocial.IdeEvento.Ambiente
            eSocialFunc.evtAdmissao.ideEvento.procEmi = Welralix.Sped.Esocial.IdeEvento.ProcessoEmissao
            eSocialFunc.evtAdmissao.ideEvento.verProc = Welralix.Sped.Esocial.IdeEvento.VersaoAplicativoEmissor

            eSocialFunc.evtAdmissao.ideEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.T_ideEmpregador()
            eSocialFunc.evtAdmissao.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            eSocialFunc.evtAdmissao.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

            eSocialFunc.evtAdmissao.trabalhador = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoTrabalhador()
            eSocialFunc.evtAdmissao.trabalhador.cpfTrab = Welralix.Sped.Esocial.Helpers.ConvStr(rsFuncDocs.Item("CPF"))
            eSocialFunc.evtAdmissao.trabalhador.nmTrab = Welralix.Sped.Esocial.Helpers.ConvStr(func.FieldVal("Nome"))
            ' Sex, education and similar coded fields are converted from byte columns through the
            ' shared Helpers converters. An out-of-range value fails at the CByte or CSByte
            ' conversion.
            eSocialFunc.evtAdmissao.trabalhador.sexo = Welralix.Sped.Esocial.Helpers.ConvSexoEnum(CByte(func.FieldVal("Sexo")))
            eSocialFunc.evtAdmissao.trabalhador.racaCor = CSByte(func.FieldVal("Raca"))

            ' Marital status 0 means no value; estCivSpecified then stays False and estCiv is not
            ' filled.
            If CByte(func.FieldVal("EstCivil")) > 0 Then
                eSocialFunc.evtAdmissao.trabalhador.estCiv = CSByte(func.FieldVal("EstCivil"))

                eSocialFunc.evtAdmissao.trabalhador.estCivSpecified = True
            End If

            eSocialFunc.evtAdmissao.trabalhador.grauInstr = Welralix.Sped.Esocial.Helpers.ConvGrauInstrucaoEnum(CByte(func.FieldVal("Instrucao")))
            eSocialFunc.evtAdmissao.trabalhador.nmSoc = Welralix.Sped.Esocial.Helpers.ConvStr(func.FieldVal("NomeSocial"))
            eSocialFunc.evtAdmissao.trabalhador.nascimento = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.T_nascimento()
            eSocialFunc.evtAdmissao.trabalhador.nascimento.dtNascto = CDate(func.FieldVal("Nascimento"))

            ' Country of birth uses the foreign origin country when that column is filled, and
            ' falls back to nationality. paisNac is always the nationality. Example: a
            ' Brazilian-national worker born abroad gets two different codes.
            Dim paisNasc As String
            If Not String.IsNullOrEmpty(CStr(rsFuncDocs.Item("EstrangeiroPaisOrigem"))) Then
                paisNasc = MyApp.ListasFixas.RetornarPaisEsocial(CStr(rsFuncDocs.Item("EstrangeiroPaisOrigem")))
            Else
                paisNasc = MyApp.ListasFixas.RetornarPaisEsocial(CStr(func.FieldVal("Nacionalidade")))
            End If

            eSocialFunc.evtAdmissao.trabalhador.nascimento.paisNascto = paisNasc
            eSocialFunc.evtAdmissao.trabalhador.nascimento.paisNac = MyApp.ListasFixas.RetornarPaisEsocial(CStr(func.FieldVal("Nacionalidade")))

            ' The address block is created only when the Enderecos row exists, and it is always
            ' filled as a Brazilian address.
            If Not rsEnd.EOF Then
                eSocialFunc.evtAdmissao.trabalhador.endereco = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoTrabalhadorEndereco()
                Dim eSocialEnd = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.T_endereco_brasil()
                eSocialFunc.evtAdmissao.trabalhador.endereco.Item = eSocialEnd

                eSocialEnd.tpLograd = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("TipoLogradouro"))
                eSocialEnd.dscLograd = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("Logradouro"))
                eSocialEnd.nrLograd = FuncHelper.NumeroLogradouro(CStr(rsEnd.Item("PosicaoDeterminante")))
                eSocialEnd.complemento = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("Complemento"))
                eSocialEnd.bairro = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("Bairro"))
                eSocialEnd.cep = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("CEP"))
                eSocialEnd.codMunic = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("CodMunicipio"))
                eSocialEnd.uf = Welralix.Sped.Esocial.Helpers.ConvUfEnum(CStr(rsEnd.Item("UF")))
            End If

            ' The immigrant block depends on the converted nationality code, not on the birth
            ' country chosen above.
            If Not FuncHelper.PaisBrasil(eSocialFunc.evtAdmissao.trabalhador.nascimento.paisNac) Then
                eSocialFunc.evtAdmissao.trabalhador.trabImig = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoTrabalhadorTrabImig()
                eSocialFunc.evtAdmissao.trabalhador.trabImig.tmpResid = CSByte(rsFuncDocs.Item("ImigranteTempoResidencia"))
                eSocialFunc.evtAdmissao.trabalhador.trabImig.tmpResidSpecified = True
                eSocialFunc.evtAdmissao.trabalhador.trabImig.condIng = CSByte(rsFuncDocs.Item("ImigranteCondicaoIngresso"))
            End If

            ' One deficiency code sets the flags: 1 physical, 2 auditory, 3 visual, 4 both mental
            ' and intellectual, 6 rehabilitated. Any other positive code, for example 5, still
            ' creates the block with every flag false. infoCota is always yes whenever the block
            ' exists.
            Dim deficiencia As Short = CShort(rsFuncDocs.Item("Deficiencia"))
            If deficiencia > 0 Then
                eSocialFunc.evtAdmissao.trabalhador.infoDeficiencia = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoTrabalhadorInfoDeficiencia()
                eSocialFunc.evtAdmissao.trabalhador.infoDeficiencia.defFisica = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 1)
                eSocialFunc.evtAdmissao.trabalhador.infoDeficiencia.defVisual = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 3)
                eSocialFunc.evtAdmissao.trabalhador.infoDeficiencia.defAuditiva = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 2)
                eSocialFunc.evtAdmissao.trabalhador.infoDeficiencia.defMental = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 4)
                eSocialFunc.evtAdmissao.trabalhador.infoDeficiencia.defIntelectual = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 4)
                eSocialFunc.evtAdmissao.trabalhador.infoDeficiencia.reabReadap = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 6)
                eSocialFunc.evtAdmissao.trabalhador.infoDeficiencia.infoCota = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(True)
                eSocialFunc.evtAdmissao.trabalhador.infoDeficiencia.infoCotaSpecified = True
            End If

            ' The list exists only when there is at least one dependent, pre-sized to RecordCount.
            ' With no rows, dependente stays Nothing and the loop below does not run.
            If Not rsDep.EOF Then eSocialFunc.evtAdmissao.trabalhador.dependente = New List(Of Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoTrabalhadorDependente)(rsDep.RecordCount)

            While Not rsDep.EOF
                Dim eSoc = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoTrabalhadorDependente()

                ' Type "99" is the catch-all, and only then is the free-text description copied.
                eSoc.tpDep = FuncHelper.ConvTipoDependente(CByte(rsDep.Item("Tipo")))
                If eSoc.tpDep = "99" Then 'outros
                    eSoc.descrDep = CStr(rsDep.Item("DescDependencia"))
                End If
                eSoc.nmDep = Welralix.Sped.Esocial.Helpers.ConvStr(rsDep.Item("Nome"))
                eSoc.dtNascto = CDate(rsDep.Item("Nascimento"))
                ' CpfDependente receives the identification type together with the raw
                ' identification, so the number it puts in cpfDep depends on that type.
                eSoc.cpfDep = FuncHelper.CpfDependente(CByte(rsDep.Item("TipoIdent")), CStr(rsDep.Item("Identificacao")))
                eSoc.depIRRF = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(CBool(rsDep.Item("DependIRRF")))
                eSoc.depSF = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(CBool(rsDep.Item("DependSalFam")))
                eSoc.incTrab = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(CBool(rsDep.Item("IncapTrabalho")))
                eSoc.incTrabSpecified = True
                eSocialFunc.evtAdmissao.trabalhador.dependente.Add(eSoc)

                ' Without MoveNext the While would never reach EOF.
                rsDep.MoveNext()
            End While

            ' The contact block appears only when phone or e-mail is non-empty. Each field inside
            ' it is then filled only if it has a value.
            Dim TemTelefone As Boolean = Not String.IsNullOrEmpty(CStr(rsFuncEnd.Item("Telefone")))
            Dim TemEmail As Boolean = Not String.IsNullOrEmpty(CStr(rsFuncEnd.Item("EMail")))

            If TemTelefone Or TemEmail Then
                eSocialFunc.evtAdmissao.trabalhador.contato = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.T_contato

                If TemTelefone Then eSocialFunc.evtAdmissao.trabalhador.contato.fonePrinc = Welralix.Sped.Esocial.Helpers.Telefone(CStr(rsFuncEnd.Item("DddTelefone")),
                                                                                                                                  CStr(rsFuncEnd.Item("Telefone")))
                If TemEmail Then eSocialFunc.evtAdmissao.trabalhador.contato.emailPrinc = Welralix.Sped.Esocial.Helpers.ConvStr(rsFuncEnd.Item("EMail"))
            End If

            eSocialFunc.evtAdmissao.vinculo = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoVinculo()
            eSocialFunc.evtAdmissao.vinculo.matricula = FuncHelper.MatriculaTrabalhador(func)
            eSocialFunc.evtAdmissao.vinculo.tpRegTrab = 1 'CLT
            eSocialFunc.evtAdmissao.vinculo.tpRegPrev = 1 'RGPS
            ' cadIni in the XML mirrors the Cadini flag computed from the admission, transfer and
            ' employer start dates.
            eSocialFunc.evtAdmissao.vinculo.cadIni = Welralix.Sped.Esocial.Helpers.ConvBool(Cadini)

            eSocialFunc.evtAdmissao.vinculo.infoRegimeTrab = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoVinculoInfoRegimeTrab()

            ' This builder always sends the celetista branch of infoRegimeTrab, placed through the
            ' Item member.
            Dim infoCeletista = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletista()
            eSocialFunc.evtAdmissao.vinculo.infoRegimeTrab.Item = infoCeletista

            infoCeletista.dtAdm = DataAdmissao
            infoCeletista.tpAdmissao = tpAdmis
            ' indAdmissao is fixed at 1 for every admission built here.
            infoCeletista.indAdmissao = 1
            infoCeletista.tpRegJor = CSByte(func.FieldVal("RegimeJornada"))
            infoCeletista.natAtividade = FuncHelper.ConvNaturezaAtividade(CStr(func.FieldVal("Vinculo")))

            ' Values above 0 are taken as the base month.
            If mesDissidio > 0 Then
                infoCeletista.dtBase = mesDissidio
                infoCeletista.dtBaseSpecified = True
            End If

            ' The union CNPJ is whatever ObterInfoSind returned for the employee's union and
            ' company.
            infoCeletista.cnpjSindCategProf = cnpjSind

            ' Traced through both conditions: a non-104 worker gets FGTS only when admitted before
            ' the first literal date. A category 104 worker gets it only when admitted before the
            ' later literal date. tpAdmis 6 never gets the block.
            If tpAdmis <> 6 AndAlso
                (catTrab = 104 OrElse DataAdmissao < #10/5/1988#) Then

                If catTrab <> 104 OrElse DataAdmissao < #10/1/2015# Then
                    infoCeletista.FGTS = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaFGTS
                    infoCeletista.FGTS.dtOpcFGTS = CDate(func.FieldVal("DataOpcao"))
                End If
            End If

            ' Category 106 adds the temporary-work block. Its hypothesis and justification come
            ' straight from the employee row.
            If catTrab = 106 Then
                infoCeletista.trabTemporario = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporario()
                infoCeletista.trabTemporario.hipLeg = CSByte(func.FieldVal("TrabTempHipLegal"))
                infoCeletista.trabTemporario.justContr = CStr(func.FieldVal("TrabTempJustContr"))

                infoCeletista.trabTemporario.ideEstabVinc = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporarioIdeEstabVinc()
                ' The linked establishment uses the company's Empr inscription with non-digits
                ' stripped by FiltrarNumeros.
                infoCeletista.trabTemporario.ideEstabVinc.tpInsc = CSByte(rsEmp.Item("TpInscEmpr"))
                infoCeletista.trabTemporario.ideEstabVinc.nrInsc = Welralix.Sped.Esocial.Helpers.FiltrarNumeros(CStr(rsEmp.Item("NrInscEmpr")))

                ' Only legal hypothesis 1 adds a substituted worker, and exactly one entry is
                ' created with the CPF stored on the employee.
                If infoCeletista.trabTemporario.hipLeg = 1 Then
                    infoCeletista.trabTemporario.ideTrabSubstituido = New List(Of Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporarioIdeTrabSubstituido)

                    Dim eSoc = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporarioIdeTrabSubstituido()
                    eSoc.cpfTrabSubst = Welralix.Sped.Esocial.Helpers.ConvStr(func.FieldVal("TrabTempCpfTrabSubst"))

                    infoCeletista.trabTemporario.ideTrabSubstituido.Add(eSoc)
                End If
            End If

            'Aprendiz
            If catTrab = 103 Then
                ' The apprentice row is optional; without it, the aprend block is not created at
                ' all.
                Dim rsApr = MyApp.db.ExecuteDataSet("SELECT *" &
                                                    " FROM FuncionarioAprendiz" &
                                                    $" WHERE FuncionarioID = {funcID}",
                                                    True,
                                                    Nothing)
                If Not rsApr.EOF Then
                    infoCeletista.aprend = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.T_aprend()
                    infoCeletista.aprend.indAprend = CSByte(rsApr.Item("ModalidadeContratacao"))

                    ' Modality 1 sends the qualifying entity's CNPJ, and modality 2 sends the
                    ' establishment's type and number. Any other value sends neither, while
                    ' cnpjPrat is always copied.
                    Select Case infoCeletista.aprend.indAprend
                        Case 1
                            infoCeletista.aprend.cnpjEntQual = Welralix.Sped.Esocial.Helpers.ConvStr(rsApr.Item("CnpjEntidadeQualificadora"))
                        Case 2
                            infoCeletista.aprend.tpInsc = CSByte(rsApr.Item("TpInscEstab"))
                            infoCeletista.aprend.tpInscSpecified = True
                            infoCeletista.aprend.nrInsc = Welralix.Sped.Esocial.Helpers.ConvStr(rsApr.Item("NrInscEstab"))
                    End Select

                    infoCeletista.aprend.cnpjPrat = Welralix.Sped.Esocial.Helpers.ConvStr(rsApr.Item("CnpjEstabAtivPraticas"))
                End If
            End If

            eSocialFunc.evtAdmissao.vinculo.infoContrato = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoVinculoInfoContrato()

            ' The job name and CBO are sent only when the job code exists in Cargos.
            If Not rsCargo.EOF Then
                eSocialFunc.evtAdmissao.vinculo.infoContrato.nmCargo = Welralix.Sped.Esocial.Helpers.ConvStr(rsCargo.Item("Descricao"))
                eSocialFunc.evtAdmissao.vinculo.infoContrato.CBOCargo = Welralix.Sped.Esocial.Helpers.ConvStr(rsCargo.Item("CBO"))
            End If

            ' acumCargo is decided only when the event is not an initial registration. The Case
            ' range compares strings, so "150-3" falls inside "100-0" To "199-9" while "200-0"
            ' does not; "201-1" and "203-8" are matched exactly.
            If Not Cadini Then
                'ideEmpregador
                Select Case CStr(rsEmp.Item("NatJuridica"))
                    Case "100-0" To "199-9", "201-1", "203-8"
                        eSocialFunc.evtAdmissao.vinculo.infoContrato.acumCargo = CType(1, Welralix.Sped.Esocial.VersaoSimplificada.S2200.TS_defFisica)
                        eSocialFunc.evtAdmissao.vinculo.infoContrato.acumCargoSpecified = True
                End Select
            End If

            eSocialFunc.evtAdmissao.vinculo.infoContrato.codCateg = FuncHelper.CodCategArquivo(catTrab)
            eSocialFunc.evtAdmissao.vinculo.infoContrato.remuneracao = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.T_remuneracao()
            eSocialFunc.evtAdmissao.vinculo.infoContrato.remuneracao.vrSalFx = Welralix.Sped.Esocial.Helpers.ConvDec(wSalario, 2)
            eSocialFunc.evtAdmissao.vinculo.infoContrato.remuneracao.undSalFixo = FuncHelper.UnidadeSalarioFixo(CShort(func.FieldVal("TipoSalario")))

            Dim tpContrato As SByte
            Dim dtTerm As Date
            ' Here the reference date is Nothing, the Date default, unlike Today in evtAdmPrelim
            ' and the alteration date in evtAltContratual.
            FuncHelper.DuracaoContratoTrab(func, tpContrato, dtTerm, Nothing)

            eSocialFunc.evtAdmissao.vinculo.infoContrato.duracao = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoVinculoInfoContratoDuracao()
            eSocialFunc.evtAdmissao.vinculo.infoContrato.duracao.tpContr = tpContrato

            ' For contract type 2, clauAssec is always sent, while dtTerm is sent only when the
            ' term date is filled.
            If tpContrato = 2 Then
                If DataHora.TemData(dtTerm) Then
                    eSocialFunc.evtAdmissao.vinculo.infoContrato.duracao.dtTerm = dtTerm
                    eSocialFunc.evtAdmissao.vinculo.infoContrato.duracao.dtTermSpecified = True
                End If

                eSocialFunc.evtAdmissao.vinculo.infoContrato.duracao.clauAssec = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(CBool(func.FieldVal("ContratoDetClauAssec")))
                eSocialFunc.evtAdmissao.vinculo.infoContrato.duracao.clauAssecSpecified = True
            End If

            With eSocialFunc.evtAdmissao.vinculo.infoContrato
                .localTrabalho = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoVinculoInfoContratoLocalTrabalho()

                ' Category 104 gets no general workplace. Categories 104 and 106 get localTempDom
                ' from the company's own address, so 106 ends up with both blocks.
                If catTrab <> 104 Then ' msm tipo insc/nroInsc do empregador.
                    .localTrabalho.localTrabGeral = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.T_localTrabGeral()
                    .localTrabalho.localTrabGeral.tpInsc = CSByte(rsEmp.Item("TpInscEstab"))
                    .localTrabalho.localTrabGeral.nrInsc = Welralix.Sped.Esocial.Helpers.FiltrarNumeros(CStr(rsEmp.Item("NrInscEstab")))
                End If

                Select Case catTrab
                    Case 104, 106 'Domestico ou trab.temp exterior
                        Dim rsEnder = MyApp.db.ExecuteDataSet($"SELECT * FROM Enderecos WHERE EnderecoID = {rsEmp.Item("EnderecoID")}",
                                                              True,
                                                              Nothing)
                        If Not rsEnder.EOF Then
                            .localTrabalho.localTempDom = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.T_endereco_brasil()
                            .localTrabalho.localTempDom.tpLograd = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("TipoLogradouro"))
                            .localTrabalho.localTempDom.dscLograd = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("Logradouro"))
                            .localTrabalho.localTempDom.nrLograd = FuncHelper.NumeroLogradouro(CStr(rsEnder.Item("PosicaoDeterminante")))
                            .localTrabalho.localTempDom.complemento = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("Complemento"))
                            .localTrabalho.localTempDom.bairro = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("Bairro"))
                            .localTrabalho.localTempDom.cep = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("CEP"))
                            .localTrabalho.localTempDom.codMunic = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("CodMunicipio"))
                            .localTrabalho.localTempDom.uf = Welralix.Sped.Esocial.Helpers.ConvUfEnum(CStr(rsEnder.Item("UF")))
                        End If
                End Select
            End With

            ' The schedule block is built only for regime 1 and only when the employee's Horarios
            ' row exists.
            If infoCeletista.tpRegJor = 1 Then
                Dim rsHor As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM Horarios WHERE CodHorario = {func.FieldVal("Horario")}",
                                                                       True,
                                                                       Nothing)
                If Not rsHor.EOF Then
                    eSocialFunc.evtAdmissao.vinculo.infoContrato.horContratual = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.T_horContratual()
                    ' Weekly hours must be positive and the worker must not be category 111;
                    ' otherwise qtdHrsSemSpecified stays False.
                    If CDec(func.FieldVal("HorasSemana")) > 0D AndAlso
                        catTrab <> 111 Then 'Não preencher para trab. avulso 
                        eSocialFunc.evtAdmissao.vinculo.infoContrato.horContratual.qtdHrsSem = Welralix.Sped.Esocial.Helpers.ConvDec(CDec(func.FieldVal("HorasSemana")), 2)
                        eSocialFunc.evtAdmissao.vinculo.infoContrato.horContratual.qtdHrsSemSpecified = True
                    End If

                    eSocialFunc.evtAdmissao.vinculo.infoContrato.horContratual.tpJornada = CSByte(rsHor.Item("TipoJornada"))
                    eSocialFunc.evtAdmissao.vinculo.infoContrato.horContratual.tmpParc = CSByte(func.FieldVal("TrabalhoParcial"))

                    If catTrab <> 111 Then 'Não preencher para trab. avulso  
                        ' JornadaPossuiHorarioNoturno checks the employee's schedule for night
                        ' hours, and the result becomes the horNoturno yes/no value.
                        eSocialFunc.evtAdmissao.vinculo.infoContrato.horContratual.horNoturno = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(FuncHelper.JornadaPossuiHorarioNoturno(funcID, CInt(func.FieldVal("Horario"))))
                        eSocialFunc.evtAdmissao.vinculo.infoContrato.horContratual.horNoturnoSpecified = True
                    End If

                    eSocialFunc.evtAdmissao.vinculo.infoContrato.horContratual.dscJorn = Welralix.Sped.Esocial.Helpers.ConvStr(rsHor.Item("DescHorario"))
                End If
            End If

            ' Admission types 2 to 4 send the succession block. The old registration is left out
            ' when Cadini is True.
            Select Case tpAdmis
                Case 2 To 4
                    eSocialFunc.evtAdmissao.vinculo.sucessaoVinc = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoVinculoSucessaoVinc()
                    eSocialFunc.evtAdmissao.vinculo.sucessaoVinc.tpInsc = tpInscAntiga
                    eSocialFunc.evtAdmissao.vinculo.sucessaoVinc.nrInsc = nrInscAntiga
                    If Not Cadini Then eSocialFunc.evtAdmissao.vinculo.sucessaoVinc.matricAnt = matrAntiga
                    eSocialFunc.evtAdmissao.vinculo.sucessaoVinc.dtTransf = dtTransf
            End Select

            Dim dtInicioAfast As Date
            Dim codMotAfast As String
            ' Afastado uses the same transfer date, so the absence window starts at the later of
            ' transfer and employer start.
            If Afastado(func, dtTransf, dtInicioAfast, codMotAfast) Then
                eSocialFunc.evtAdmissao.vinculo.afastamento = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoVinculoAfastamento()
                eSocialFunc.evtAdmissao.vinculo.afastamento.dtIniAfast = dtInicioAfast
                eSocialFunc.evtAdmissao.vinculo.afastamento.codMotAfast = codMotAfast
            End If

            ' Val reads the leading number of TipoAdmissao, so a value such as "5 - ..." also
            ' matches. `And` evaluates both sides.
            If Val(CStr(func.FieldVal("TipoAdmissao"))) = 5 And
                Cadini Then
                'Informações do desligamento
                ' para trabalhadores sem vínculo (transferência)
                Dim DataReintegracao As Date = CDate(func.FieldVal("DtReintegracao"))
                Dim dtDesligamento As Date = CDate(func.FieldVal("DataRescisao"))
                ' With no reintegration date, an empty termination block is sent. With
                ' reintegration after the employer's start and termination before it, the block is
                ' sent with dtDeslig when that date is filled. Any other combination sends no
                ' block.
                If Not DataHora.TemData(DataReintegracao) Then
                    eSocialFunc.evtAdmissao.vinculo.desligamento = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoVinculoDesligamento()
                ElseIf DataReintegracao > mGuia.Empregador.DtInicioEsocialNaoPeriodicos And
                  dtDesligamento < mGuia.Empregador.DtInicioEsocialNaoPeriodicos Then
                    eSocialFunc.evtAdmissao.vinculo.desligamento = New Welralix.Sped.Esocial.VersaoSimplificada.S2200.eSocialEvtAdmissaoVinculoDesligamento()
                    If DataHora.TemData(dtDesligamento) Then
                        eSocialFunc.evtAdmissao.vinculo.desligamento.dtDeslig = dtDesligamento
                    End If
                End If
            End If

            ' Queued only after every block is set; the method has no path that returns False.
            mGuia.GerenciadorLote.AdicionarEvento(eSocialFunc, mGuia.DbEvento)
            Return True
        End Function

        ''' <summary>
        ''' Builds evtAltCadastral, which carries the personal data part of evtAdmissao. Name, sex,
        ''' race, marital status, education, nationality, address, immigrant data, deficiency,
        ''' dependents and contact are sent under alteracao. It is always sent as an original event,
        ''' with the period and dtAlteracao both taken from Opções.DtAlteracao.
        ''' </summary>
        Private Function GerarRegistro2205(item As ItemFiltro, func As IRecordset) As Boolean
            Dim funcID As Integer = CInt(func.FieldVal("FuncionarioID"))
            Dim rsFuncDocs As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {funcID}",
                                                                        True,
                                                                        Nothing)
            Dim rsFuncEnd As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioEndereco WHERE FuncionarioID = {funcID}",
                                                                       True,
                                                                       Nothing)
            ' As in evtAdmissao, the FuncionarioEndereco read supplies the EnderecoID for this
            ' query and must come first.
            Dim rsEnd As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM Enderecos WHERE EnderecoID = {rsFuncEnd.Item("EnderecoID")}",
                                                                   True,
                                                                   Nothing)
            Dim rsDep As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDependentes WHERE FuncionarioID = {funcID}",
                                                                   True,
                                                                   Nothing)

            ' The event period is the alteration date set in the options, not a date stored on the
            ' employee.
            mGuia.CriarDbEvento(item.IdRegistroWelralix,
                                FuncHelper.DescRegistro(func, True, Nothing),
                                Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(Opções.DtAlteracao),
                                FolhaHelper.IndApuracao.Mensal,
                                0)

            Dim eSocialFunc = New Welralix.Sped.Esocial.VersaoSimplificada.S2205.eSocial()
            eSocialFunc.evtAltCadastral = New Welralix.Sped.Esocial.VersaoSimplificada.S2205.eSocialEvtAltCadastral()
            eSocialFunc.evtAltCadastral.Id = mGuia.DbEvento.IdEvento

            eSocialFunc.evtAltCadastral.ideEvento = New Welralix.Sped.Esocial.VersaoSimplificada.S2205.T_ideEvento_trab()
            ' No rectification path exists here; item.Retificacao is not consulted.
            eSocialFunc.evtAltCadastral.ideEvento.indRetif = Welralix.Sped.Esocial.IndiceRetificacao.Original
            eSocialFunc.evtAltCadastral.ideEvento.tpAmb = Welralix.Sped.Esocial.IdeEvento.Ambiente
            eSocialFunc.evtAltCadastral.ideEvento.procEmi = Welralix.Sped.Esocial.IdeEvento.ProcessoEmissao
            eSocialFunc.evtAltCadastral.ideEvento.verProc = Welralix.Sped.Esocial.IdeEvento.VersaoAplicativoEmissor

            eSocialFunc.evtAltCadastral.ideEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S2205.T_ideEmpregador()
            eSocialFunc.evtAltCadastral.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            eSocialFunc.evtAltCadastral.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

            eSocialFunc.evtAltCadastral.ideTrabalhador = New Welralix.Sped.Esocial.VersaoSimplificada.S2205.eSocialEvtAltCadastralIdeTrabalhador()
            eSocialFunc.evtAltCadastral.ideTrabalhador.cpfTrab = Welralix.Sped.Esocial.Helpers.ConvStr(rsFuncDocs.Item("CPF"))

            eSocialFunc.evtAltCadastral.alteracao = New Welralix.Sped.Esocial.VersaoSimplificada.S2205.eSocialEvtAltCadastralAlteracao()
            eSocialFunc.evtAltCadastral.alteracao.dtAlteracao = Opções.DtAlteracao

            eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador = New Welralix.Sped.Esocial.VersaoSimplificada.S2205.eSocialEvtAltCadastralAlteracaoDadosTrabalhador()
            eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.nmTrab = Welralix.Sped.Esocial.Helpers.ConvStr(func.FieldVal("Nome"))
            eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.sexo = Welralix.Sped.Esocial.Helpers.ConvSexoEnum(CByte(func.FieldVal("Sexo")))
            eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.racaCor = CSByte(func.FieldVal("Raca"))

            If CByte(func.FieldVal("EstCivil")) > 0 Then
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.estCiv = CSByte(func.FieldVal("EstCivil"))

                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.estCivSpecified = True
            End If

            eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.grauInstr = Welralix.Sped.Esocial.Helpers.ConvGrauInstrucaoEnum(CByte(func.FieldVal("Instrucao")))
            eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.nmSoc = Welralix.Sped.Esocial.Helpers.ConvStr(func.FieldVal("NomeSocial"))
            ' Only nationality is sent here; this event has no birth block.
            eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.paisNac = MyApp.ListasFixas.RetornarPaisEsocial(CStr(func.FieldVal("Nacionalidade")))

            ' The address is filled only when the Enderecos row exists, always as a Brazilian
            ' address.
            If Not rsEnd.EOF Then
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.endereco = New Welralix.Sped.Esocial.VersaoSimplificada.S2205.eSocialEvtAltCadastralAlteracaoDadosTrabalhadorEndereco()
                Dim eSocialEnd = New Welralix.Sped.Esocial.VersaoSimplificada.S2205.T_endereco_brasil()
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.endereco.Item = eSocialEnd

                eSocialEnd.tpLograd = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("TipoLogradouro"))
                eSocialEnd.dscLograd = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("Logradouro"))
                eSocialEnd.nrLograd = FuncHelper.NumeroLogradouro(CStr(rsEnd.Item("PosicaoDeterminante")))
                eSocialEnd.complemento = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("Complemento"))
                eSocialEnd.bairro = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("Bairro"))
                eSocialEnd.cep = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("CEP"))
                eSocialEnd.codMunic = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("CodMunicipio"))
                eSocialEnd.uf = Welralix.Sped.Esocial.Helpers.ConvUfEnum(CStr(rsEnd.Item("UF")))
            End If

            If Not FuncHelper.PaisBrasil(eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.paisNac) Then
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.trabImig = New Welralix.Sped.Esocial.VersaoSimplificada.S2205.eSocialEvtAltCadastralAlteracaoDadosTrabalhadorTrabImig()
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.trabImig.tmpResid = CSByte(rsFuncDocs.Item("ImigranteTempoResidencia"))
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.trabImig.tmpResidSpecified = True
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.trabImig.condIng = CSByte(rsFuncDocs.Item("ImigranteCondicaoIngresso"))
            End If

            ' Same deficiency mapping as evtAdmissao, for example code 4 sets both defMental and
            ' defIntelectual, and infoCota is always yes.
            Dim deficiencia As Short = CShort(rsFuncDocs.Item("Deficiencia"))
            If deficiencia > 0 Then
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.infoDeficiencia = New Welralix.Sped.Esocial.VersaoSimplificada.S2205.eSocialEvtAltCadastralAlteracaoDadosTrabalhadorInfoDeficiencia()
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.infoDeficiencia.defFisica = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 1)
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.infoDeficiencia.defVisual = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 3)
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.infoDeficiencia.defAuditiva = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 2)
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.infoDeficiencia.defMental = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 4)
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.infoDeficiencia.defIntelectual = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 4)
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.infoDeficiencia.reabReadap = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 6)
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.infoDeficiencia.infoCota = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(True)

                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.infoDeficiencia.infoCotaSpecified = True
            End If

            ' The dependent list is left as Nothing when the worker has none.
            If Not rsDep.EOF Then eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.dependente = New List(Of Welralix.Sped.Esocial.VersaoSimplificada.S2205.eSocialEvtAltCadastralAlteracaoDadosTrabalhadorDependente)(rsDep.RecordCount)

            While Not rsDep.EOF
                Dim eSoc = New Welralix.Sped.Esocial.VersaoSimplificada.S2205.eSocialEvtAltCadastralAlteracaoDadosTrabalhadorDependente()

                eSoc.tpDep = FuncHelper.ConvTipoDependente(CByte(rsDep.Item("Tipo")))
                If eSoc.tpDep = "99" Then 'outros
                    eSoc.descrDep = CStr(rsDep.Item("DescDependencia"))
                End If
                eSoc.nmDep = Welralix.Sped.Esocial.Helpers.ConvStr(rsDep.Item("Nome"))
                eSoc.dtNascto = CDate(rsDep.Item("Nascimento"))
                eSoc.cpfDep = FuncHelper.CpfDependente(CByte(rsDep.Item("TipoIdent")), Welralix.Sped.Esocial.Helpers.ConvStr(rsDep.Item("Identificacao")))
                eSoc.depIRRF = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(CBool(rsDep.Item("DependIRRF")))
                eSoc.depSF = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(CBool(rsDep.Item("DependSalFam")))
                eSoc.incTrab = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(CBool(rsDep.Item("IncapTrabalho")))
                eSoc.incTrabSpecified = True
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.dependente.Add(eSoc)

                ' Advances to the next dependent; the loop ends at EOF.
                rsDep.MoveNext()
            End While

            Dim TemTelefone As Boolean = Not String.IsNullOrEmpty(CStr(rsFuncEnd.Item("Telefone")))
            Dim TemEmail As Boolean = Not String.IsNullOrEmpty(CStr(rsFuncEnd.Item("EMail")))

            ' Phone and e-mail are checked separately, so a worker with only an e-mail gets a
            ' contact block without fonePrinc.
            If TemTelefone Or TemEmail Then
                eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.contato = New Welralix.Sped.Esocial.VersaoSimplificada.S2205.T_contato

                If TemTelefone Then eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.contato.fonePrinc = Welralix.Sped.Esocial.Helpers.Telefone(CStr(rsFuncEnd.Item("DddTelefone")),
                                                                                                                                                  CStr(rsFuncEnd.Item("Telefone")))
                If TemEmail Then eSocialFunc.evtAltCadastral.alteracao.dadosTrabalhador.contato.emailPrinc = Welralix.Sped.Esocial.Helpers.ConvStr(rsFuncEnd.Item("EMail"))
            End If

            mGuia.GerenciadorLote.AdicionarEvento(eSocialFunc, mGuia.DbEvento)
            Return True
        End Function

        ''' <summary>
        ''' Builds evtAltContratual. It first asks the event status for the last S-2206 of this
        ''' employee and lets CovidAlteracaoSalario replace the alteration date and salary. The date
        ''' that results sets the period, dtAlteracao and the contract duration reference. When the
        ''' COVID path applies, an observation is added and the history row is marked before the
        ''' event is queued.
        ''' </summary>
        Private Function GerarRegistro2206(item As ItemFiltro, func As IRecordset) As Boolean
            Dim funcID As Integer = func.FieldVal("FuncionarioID")
            Dim rsFuncDocs As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {funcID}",
                                                                        True,
                                                                        Nothing)
            Dim rsEmp As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT TpInscEmpr, NrInscEmpr, TpInscEstab, NrInscEstab, EnderecoID, NatJuridica" &
                                                                   $" FROM Empresas WHERE Empresa = {func.FieldVal("Empresa")}",
                                                                   True,
                                                                   Nothing)
            Dim rsCargo As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT Descricao, CBO" &
                                                                     $" FROM Cargos WHERE Cargo = {func.FieldVal("CodCargo")}",
                                                                     True,
                                                                     Nothing)
            Dim wSalario As Decimal = ObterSalario(funcID, CShort(func.FieldVal("TipoSalario")))

            Dim dtStatus As Date
            Dim dscAlt As String = Nothing
            Dim nrRecibo As String = Nothing
            ' The status lookup fills dtStatus by reference for this company and employee.
            ' TemSalarioAlterado further down compares salary history against that date.
            Call FiltroXml.StatusDoEvento(mGuia.CodEmpresaRepresentante,
                                          EsocialTipoEvento.S2206,
                                          funcID, nrRecibo, 0, dtStatus, Nothing, False, Nothing)

            Dim obsCovid As String = Nothing
            Dim dtSalario As Date
            Dim idHistCargosSalarios As Integer
            ' When this returns True, dtSalario becomes the alteration date, obsCovid is sent
            ' as the observation, and idHistCargosSalarios is the history row marked after the XML
            ' is filled.
            Dim CovidFuncSalario As Boolean = FuncHelper.CovidAlteracaoSalario(funcID,
                                                                               dtSalario,
                                                                               wSalario,
                                                                               obsCovid,
                                                                               idHistCargosSalarios)

            ' Example: when CovidAlteracaoSalario returns True, the salary-history date is used;
            ' otherwise the date typed in the options is used.
            Dim dtAltContratual = If(CovidFuncSalario,
                                     dtSalario, Opções.DtAlteracao)

            Dim cnpjSind As String = Nothing
            Dim mesDissidio As SByte
            FuncHelper.ObterInfoSind(CShort(func.FieldVal("Sindicato")),
                                     CShort(func.FieldVal("Empresa")),
                                     cnpjSind,
                                     mesDissidio)

            Dim catTrab As Short = CShort(func.FieldVal("CategTrabalhadorEsocial"))

            ' The event period follows dtAltContratual, so a COVID salary change can land in a
            ' different month from the options date.
            mGuia.CriarDbEvento(item.IdRegistroWelralix,
                                FuncHelper.DescRegistro(func, True, Nothing),
                                Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(dtAltContratual),
                                FolhaHelper.IndApuracao.Mensal,
                                0)
            Dim eSocialFunc = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.eSocial

            eSocialFunc.evtAltContratual = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.eSocialEvtAltContratual()
            eSocialFunc.evtAltContratual.Id = mGuia.DbEvento.IdEvento

            eSocialFunc.evtAltContratual.ideEvento = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.T_ideEvento_trab()
            eSocialFunc.evtAltContratual.ideEvento.indRetif = Welralix.Sped.Esocial.IndiceRetificacao.Original
            eSocialFunc.evtAltContratual.ideEvento.tpAmb = Welralix.Sped.Esocial.IdeEvento.Ambiente
            eSocialFunc.evtAltContratual.ideEvento.procEmi = Welralix.Sped.Esocial.IdeEvento.ProcessoEmissao
            eSocialFunc.evtAltContratual.ideEvento.verProc = Welralix.Sped.Esocial.IdeEvento.VersaoAplicativoEmissor

            eSocialFunc.evtAltContratual.ideEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.T_ideEmpregador()
            eSocialFunc.evtAltContratual.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            eSocialFunc.evtAltContratual.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

            eSocialFunc.evtAltContratual.ideVinculo = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.T_ideVinculo()
            eSocialFunc.evtAltContratual.ideVinculo.cpfTrab = Welralix.Sped.Esocial.Helpers.ConvStr(rsFuncDocs.Item("CPF"))
            eSocialFunc.evtAltContratual.ideVinculo.matricula = FuncHelper.MatriculaTrabalhador(func)

            eSocialFunc.evtAltContratual.altContratual = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.eSocialEvtAltContratualAltContratual()
            eSocialFunc.evtAltContratual.altContratual.dtAlteracao = dtAltContratual

            ' dtEfeito starts as the options value and may be replaced from the table month just
            ' below.
            Dim dtEfeito As Date = Opções.DtEfeito
            ' AndAlso binds tighter than OrElse, so this reads as: agreement date present AND
            ' ((mesDissidio in 1..12) OR (manual date AND dtEfeito present)). For example, with an
            ' agreement date, mesDissidio 0 and a filled DtEfeito, dtEf is still written unless the
            ' date comes from the table.
            If DataHora.TemData(Opções.Dissidio.DtAcordoColetivo) AndAlso
                (1 <= mesDissidio AndAlso mesDissidio <= 12 OrElse
                 Not Opções.DtEfeitoUsarTabela AndAlso DataHora.TemData(dtEfeito)) Then
                ' With this option set, the effective date is rebuilt as day 1 of month
                ' mesDissidio in the current competence year. Here mesDissidio is used as a
                ' month number, so it must be 1 to 12 for New Date to accept it. For example, 5
                ' gives the first of May of the competence year.
                If Opções.DtEfeitoUsarTabela Then
                    dtEfeito = New Date(CInt(MyApp.Competencia.Ano), mesDissidio, 1)
                End If

                ' When the outer condition fails, dtEfSpecified stays False and no effective date
                ' is written.
                eSocialFunc.evtAltContratual.altContratual.dtEf = dtEfeito
                eSocialFunc.evtAltContratual.altContratual.dtEfSpecified = True
            End If

            'Covid-19
            If FuncHelper.TemSalarioAlterado(funcID, dtStatus, dscAlt) Then
                eSocialFunc.evtAltContratual.altContratual.dscAlt = Welralix.Sped.Esocial.Helpers.ConvStr(dscAlt)
            End If

            eSocialFunc.evtAltContratual.altContratual.vinculo = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.eSocialEvtAltContratualAltContratualVinculo

            eSocialFunc.evtAltContratual.altContratual.vinculo.tpRegPrev = 1 'RGPS

            eSocialFunc.evtAltContratual.altContratual.vinculo.infoRegimeTrab = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.eSocialEvtAltContratualAltContratualVinculoInfoRegimeTrab
            Dim infoCeletista = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.eSocialEvtAltContratualAltContratualVinculoInfoRegimeTrabInfoCeletista

            eSocialFunc.evtAltContratual.altContratual.vinculo.infoRegimeTrab.infoCeletista = infoCeletista
            infoCeletista.tpRegJor = CSByte(func.FieldVal("RegimeJornada"))
            infoCeletista.natAtividade = FuncHelper.ConvNaturezaAtividade(CStr(func.FieldVal("Vinculo")))

            ' The base month follows the same rule as in evtAdmissao: it is sent only when
            ' positive.
            If mesDissidio > 0 Then
                infoCeletista.dtBase = mesDissidio
                infoCeletista.dtBaseSpecified = True
            End If

            infoCeletista.cnpjSindCategProf = cnpjSind

            If catTrab = 103 Then 'Aprendiz
                Dim rsApr = MyApp.db.ExecuteDataSet("SELECT *" &
                                                    " FROM FuncionarioAprendiz" &
                                                    $" WHERE FuncionarioID = {funcID}",
                                                    True,
                                                    Nothing)
                ' Apprentice data here follows the same modality rules as in evtAdmissao.
                If Not rsApr.EOF Then
                    infoCeletista.aprend = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.T_aprend
                    infoCeletista.aprend.indAprend = CSByte(rsApr.Item("ModalidadeContratacao"))

                    Select Case infoCeletista.aprend.indAprend
                        Case 1
                            infoCeletista.aprend.cnpjEntQual = Welralix.Sped.Esocial.Helpers.ConvStr(rsApr.Item("CnpjEntidadeQualificadora"))
                        Case 2
                            infoCeletista.aprend.tpInsc = CSByte(rsApr.Item("TpInscEstab"))
                            infoCeletista.aprend.tpInscSpecified = True
                            infoCeletista.aprend.nrInsc = Welralix.Sped.Esocial.Helpers.ConvStr(rsApr.Item("NrInscEstab"))
                    End Select

                    infoCeletista.aprend.cnpjPrat = Welralix.Sped.Esocial.Helpers.ConvStr(rsApr.Item("CnpjEstabAtivPraticas"))
                End If
            End If

            eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.eSocialEvtAltContratualAltContratualVinculoInfoContrato()

            If Not rsCargo.EOF Then
                eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.nmCargo = Welralix.Sped.Esocial.Helpers.ConvStr(rsCargo.Item("Descricao"))
                eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.CBOCargo = Welralix.Sped.Esocial.Helpers.ConvStr(rsCargo.Item("CBO"))
            End If

            'ideEmpregador
            Select Case CStr(rsEmp.Item("NatJuridica"))
                Case "100-0" To "199-9", "201-1", "203-8"
                    eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.acumCargo = CType(1, Welralix.Sped.Esocial.VersaoSimplificada.S2206.TS_sim_nao)
                    eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.acumCargoSpecified = True
            End Select

            eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.codCateg = FuncHelper.CodCategArquivo(catTrab)
            eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.remuneracao = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.T_remuneracao()
            eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.remuneracao.vrSalFx = Welralix.Sped.Esocial.Helpers.ConvDec(wSalario, 2)
            eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.remuneracao.undSalFixo = FuncHelper.UnidadeSalarioFixo(CShort(func.FieldVal("TipoSalario")))

            Dim tpContrato As SByte
            Dim dtTerm As Date
            ' The contract duration is measured against the alteration date actually sent in the
            ' event.
            FuncHelper.DuracaoContratoTrab(func, tpContrato, dtTerm, dtAltContratual)

            eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.duracao = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.eSocialEvtAltContratualAltContratualVinculoInfoContratoDuracao()
            eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.duracao.tpContr = tpContrato

            ' `And` evaluates both sides; dtTerm appears only for type 2 with a filled date.
            If tpContrato = 2 And DataHora.TemData(dtTerm) Then
                eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.duracao.dtTerm = dtTerm
                eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.duracao.dtTermSpecified = True
            End If

            With eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato

                .localTrabalho = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.eSocialEvtAltContratualAltContratualVinculoInfoContratoLocalTrabalho()

                ' Same workplace rules as evtAdmissao: no general workplace for 104, and the
                ' company address as localTempDom for 104 and 106.
                If catTrab <> 104 Then ' msm tipo insc/nroInsc do empregador.
                    .localTrabalho.localTrabGeral = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.T_localTrabGeral()
                    .localTrabalho.localTrabGeral.tpInsc = CSByte(rsEmp.Item("TpInscEstab"))
                    .localTrabalho.localTrabGeral.nrInsc = Welralix.Sped.Esocial.Helpers.FiltrarNumeros(CStr(rsEmp.Item("NrInscEstab")))
                End If

                Select Case catTrab
                    Case 104, 106 'Domestico ou trab.temp exterior
                        Dim rsEnder = MyApp.db.ExecuteDataSet("SELECT * FROM Enderecos" &
                                                              $" WHERE EnderecoID = {rsEmp.Item("EnderecoID")}",
                                                              True,
                                                              Nothing)
                        If Not rsEnder.EOF Then
                            .localTrabalho.localTempDom = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.T_endereco_brasil()
                            .localTrabalho.localTempDom.tpLograd = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("TipoLogradouro"))
                            .localTrabalho.localTempDom.dscLograd = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("Logradouro"))
                            .localTrabalho.localTempDom.nrLograd = FuncHelper.NumeroLogradouro(CStr(rsEnder.Item("PosicaoDeterminante")))
                            .localTrabalho.localTempDom.complemento = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("Complemento"))
                            .localTrabalho.localTempDom.bairro = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("Bairro"))
                            .localTrabalho.localTempDom.cep = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("CEP"))
                            .localTrabalho.localTempDom.codMunic = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("CodMunicipio"))
                            .localTrabalho.localTempDom.uf = Welralix.Sped.Esocial.Helpers.ConvUfEnum(CStr(rsEnder.Item("UF")))
                        End If
                End Select

            End With

            ' The schedule block follows the same rules as in evtAdmissao, including skipping
            ' hours and night flag for category 111.
            If infoCeletista.tpRegJor = 1 Then
                Dim rsHor As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM Horarios WHERE CodHorario = {func.FieldVal("Horario")}",
                                                                       True,
                                                                       Nothing)
                If Not rsHor.EOF Then
                    eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.horContratual = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.T_horContratual()
                    If CDec(func.FieldVal("HorasSemana")) > 0D AndAlso
                        catTrab <> 111 Then 'Não preencher para trab. avulso 
                        eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.horContratual.qtdHrsSem = Welralix.Sped.Esocial.Helpers.ConvDec(CDec(func.FieldVal("HorasSemana")), 2)
                        eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.horContratual.qtdHrsSemSpecified = True
                    End If

                    eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.horContratual.tpJornada = CSByte(rsHor.Item("TipoJornada"))
                    eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.horContratual.tmpParc = CSByte(func.FieldVal("TrabalhoParcial"))
                    If catTrab <> 111 Then 'Não preencher para trab. avulso 
                        eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.horContratual.horNoturno = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(FuncHelper.JornadaPossuiHorarioNoturno(funcID, CInt(func.FieldVal("Horario"))))
                        eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.horContratual.horNoturnoSpecified = True
                    End If

                    eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.horContratual.dscJorn = Welralix.Sped.Esocial.Helpers.ConvStr(rsHor.Item("DescHorario"))
                End If
            End If

            'Covid-19
            If CovidFuncSalario Then
                ' The observation list holds a single entry with the text returned by
                ' CovidAlteracaoSalario.
                eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.observacoes = New List(Of Welralix.Sped.Esocial.VersaoSimplificada.S2206.eSocialEvtAltContratualAltContratualVinculoInfoContratoObservacoes)

                Dim observacao = New Welralix.Sped.Esocial.VersaoSimplificada.S2206.eSocialEvtAltContratualAltContratualVinculoInfoContratoObservacoes()
                observacao.observacao = obsCovid
                eSocialFunc.evtAltContratual.altContratual.vinculo.infoContrato.observacoes.Add(observacao)

                ' The row is marked before AdicionarEvento, so Motivo already reads "enviando"
                ' while the event is only queued in the batch.
                CovidAtualizarHistCargosSalarios(idHistCargosSalarios)
            End If

            ' Queued with the DbEvento created above.
            mGuia.GerenciadorLote.AdicionarEvento(eSocialFunc, mGuia.DbEvento)
            Return True
        End Function

        ''' <summary>
        ''' Builds evtTSVInicio. Personal data is filled as in evtAdmissao, then infoTSVInicio with
        ''' cadIni, registration, category and start date. Five flags, each derived from the
        ''' category and sometimes the job or salary, decide which infoComplementares parts appear:
        ''' job, remuneration, FGTS, trainee and workplace. An absence block follows when Afastado
        ''' finds one.
        ''' </summary>
        Private Function GerarRegistro2300(item As ItemFiltro, func As IRecordset) As Boolean
            Dim funcID As Integer = CInt(func.FieldVal("FuncionarioID"))
            Dim rsFuncDocs As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {funcID}",
                                                                        True,
                                                                        Nothing)
            Dim rsFuncEnd As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioEndereco WHERE FuncionarioID = {funcID}",
                                                                       True,
                                                                       Nothing)
            Dim rsEnd As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM Enderecos WHERE EnderecoID = {rsFuncEnd.Item("EnderecoID")}",
                                                                   True,
                                                                   Nothing)
            Dim rsDep As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDependentes WHERE FuncionarioID = {funcID}",
                                                                   True,
                                                                   Nothing)
            Dim rsEmp As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT TpInscEmpr, NrInscEmpr, TpInscEstab, NrInscEstab, EnderecoID, NatJuridica" &
                                                                   $" FROM Empresas WHERE Empresa = {func.FieldVal("Empresa")}",
                                                                   True,
                                                                   Nothing)
            Dim rsCargo As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT Descricao, CBO" &
                                                                     $" FROM Cargos WHERE Cargo = {func.FieldVal("CodCargo")}",
                                                                     True,
                                                                     Nothing)
            Dim catTrab As Short = CShort(func.FieldVal("CategTrabalhadorEsocial"))
            Dim wSalario As Decimal = ObterSalario(funcID, CShort(func.FieldVal("TipoSalario")))

            ' Here Cadini looks at the admission date only, with no transfer date involved.
            ' Example: admitted before the employer's start gives cadIni yes and the period is the
            ' employer's start.
            Dim Cadini As Boolean = CDate(func.FieldVal("Admissao")) < mGuia.Empregador.DtInicioEsocialNaoPeriodicos
            Dim dtCadastro As Date = If(Cadini, mGuia.Empregador.DtInicioEsocialNaoPeriodicos, CDate(func.FieldVal("Admissao")))

            mGuia.CriarDbEvento(item.IdRegistroWelralix,
                                FuncHelper.DescRegistro(func, True, Nothing),
                                Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(dtCadastro),
                                FolhaHelper.IndApuracao.Mensal,
                                0)

            Dim eSocialTsv = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.eSocial()
            eSocialTsv.evtTSVInicio = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.eSocialEvtTSVInicio()
            eSocialTsv.evtTSVInicio.Id = mGuia.DbEvento.IdEvento

            eSocialTsv.evtTSVInicio.ideEvento = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.T_ideEvento_trab()
            eSocialTsv.evtTSVInicio.ideEvento.indRetif = Welralix.Sped.Esocial.IndiceRetificacao.Original
            eSocialTsv.evtTSVInicio.ideEvento.tpAmb = Welralix.Sped.Esocial.IdeEvento.Ambiente
            eSocialTsv.evtTSVInicio.ideEvento.procEmi = Welralix.Sped.Esocial.IdeEvento.ProcessoEmissao
            eSocialTsv.evtTSVInicio.ideEvento.verProc = Welralix.Sped.Esocial.IdeEvento.VersaoAplicativoEmissor

            eSocialTsv.evtTSVInicio.ideEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.T_ideEmpregador()
            eSocialTsv.evtTSVInicio.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            eSocialTsv.evtTSVInicio.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

            eSocialTsv.evtTSVInicio.trabalhador = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.eSocialEvtTSVInicioTrabalhador()
            eSocialTsv.evtTSVInicio.trabalhador.cpfTrab = Welralix.Sped.Esocial.Helpers.ConvStr(rsFuncDocs.Item("CPF"))
            eSocialTsv.evtTSVInicio.trabalhador.nmTrab = Welralix.Sped.Esocial.Helpers.ConvStr(func.FieldVal("Nome"))
            eSocialTsv.evtTSVInicio.trabalhador.sexo = Welralix.Sped.Esocial.Helpers.ConvSexoEnum(CByte(func.FieldVal("Sexo")))
            eSocialTsv.evtTSVInicio.trabalhador.racaCor = CSByte(func.FieldVal("Raca"))

            If CByte(func.FieldVal("EstCivil")) > 0 Then
                eSocialTsv.evtTSVInicio.trabalhador.estCiv = CSByte(func.FieldVal("EstCivil"))

                eSocialTsv.evtTSVInicio.trabalhador.estCivSpecified = True
            End If

            eSocialTsv.evtTSVInicio.trabalhador.grauInstr = Welralix.Sped.Esocial.Helpers.ConvGrauInstrucaoEnum(CByte(func.FieldVal("Instrucao")))
            eSocialTsv.evtTSVInicio.trabalhador.nmSoc = Welralix.Sped.Esocial.Helpers.ConvStr(func.FieldVal("NomeSocial"))

            Dim paisNasc As String
            If Not String.IsNullOrEmpty(CStr(rsFuncDocs.Item("EstrangeiroPaisOrigem"))) Then
                paisNasc = MyApp.ListasFixas.RetornarPaisEsocial(CStr(rsFuncDocs.Item("EstrangeiroPaisOrigem")))
            Else
                paisNasc = MyApp.ListasFixas.RetornarPaisEsocial(CStr(func.FieldVal("Nacionalidade")))
            End If

            eSocialTsv.evtTSVInicio.trabalhador.nascimento = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.T_nascimento()
            eSocialTsv.evtTSVInicio.trabalhador.nascimento.dtNascto = CDate(func.FieldVal("Nascimento"))
            eSocialTsv.evtTSVInicio.trabalhador.nascimento.paisNascto = paisNasc
            eSocialTsv.evtTSVInicio.trabalhador.nascimento.paisNac = MyApp.ListasFixas.RetornarPaisEsocial(CStr(func.FieldVal("Nacionalidade")))

            If Not rsEnd.EOF Then
                eSocialTsv.evtTSVInicio.trabalhador.endereco = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.eSocialEvtTSVInicioTrabalhadorEndereco()
                Dim eSocialEnd = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.T_endereco_brasil()
                eSocialTsv.evtTSVInicio.trabalhador.endereco.Item = eSocialEnd
                eSocialEnd.tpLograd = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("TipoLogradouro"))
                eSocialEnd.dscLograd = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("Logradouro"))
                eSocialEnd.nrLograd = FuncHelper.NumeroLogradouro(CStr(rsEnd.Item("PosicaoDeterminante")))
                eSocialEnd.complemento = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("Complemento"))
                eSocialEnd.bairro = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("Bairro"))
                eSocialEnd.cep = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("CEP"))
                eSocialEnd.codMunic = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnd.Item("CodMunicipio"))
                eSocialEnd.uf = Welralix.Sped.Esocial.Helpers.ConvUfEnum(CStr(rsEnd.Item("UF")))
            End If

            If Not FuncHelper.PaisBrasil(eSocialTsv.evtTSVInicio.trabalhador.nascimento.paisNac) Then
                eSocialTsv.evtTSVInicio.trabalhador.trabImig = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.eSocialEvtTSVInicioTrabalhadorTrabImig()
                eSocialTsv.evtTSVInicio.trabalhador.trabImig.tmpResid = CSByte(rsFuncDocs.Item("ImigranteTempoResidencia"))
                eSocialTsv.evtTSVInicio.trabalhador.trabImig.tmpResidSpecified = True
                eSocialTsv.evtTSVInicio.trabalhador.trabImig.condIng = CSByte(rsFuncDocs.Item("ImigranteCondicaoIngresso"))
            End If

            ' Same code mapping as evtAdmissao, but the block carries no infoCota here.
            Dim deficiencia As Short = CShort(rsFuncDocs.Item("Deficiencia"))
            If deficiencia > 0 Then
                eSocialTsv.evtTSVInicio.trabalhador.infoDeficiencia = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.eSocialEvtTSVInicioTrabalhadorInfoDeficiencia()
                eSocialTsv.evtTSVInicio.trabalhador.infoDeficiencia.defFisica = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 1)
                eSocialTsv.evtTSVInicio.trabalhador.infoDeficiencia.defVisual = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 3)
                eSocialTsv.evtTSVInicio.trabalhador.infoDeficiencia.defAuditiva = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 2)
                eSocialTsv.evtTSVInicio.trabalhador.infoDeficiencia.defMental = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 4)
                eSocialTsv.evtTSVInicio.trabalhador.infoDeficiencia.defIntelectual = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 4)
                eSocialTsv.evtTSVInicio.trabalhador.infoDeficiencia.reabReadap = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(deficiencia = 6)
            End If

            ' Left as Nothing when the worker has no dependents.
            If Not rsDep.EOF Then eSocialTsv.evtTSVInicio.trabalhador.dependente = New List(Of Welralix.Sped.Esocial.VersaoSimplificada.S2300.eSocialEvtTSVInicioTrabalhadorDependente)(rsDep.RecordCount)

            While Not rsDep.EOF
                Dim eSoc = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.eSocialEvtTSVInicioTrabalhadorDependente()

                eSoc.tpDep = FuncHelper.ConvTipoDependente(CByte(rsDep.Item("Tipo")))
                If eSoc.tpDep = "99" Then 'outros
                    eSoc.descrDep = CStr(rsDep.Item("DescDependencia"))
                End If
                eSoc.nmDep = Welralix.Sped.Esocial.Helpers.ConvStr(rsDep.Item("Nome"))
                eSoc.dtNascto = CDate(rsDep.Item("Nascimento"))
                eSoc.cpfDep = FuncHelper.CpfDependente(CByte(rsDep.Item("TipoIdent")), CStr(rsDep.Item("Identificacao")))
                eSoc.depIRRF = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(CBool(rsDep.Item("DependIRRF")))
                eSoc.depSF = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(CBool(rsDep.Item("DependSalFam")))
                eSoc.incTrab = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(CBool(rsDep.Item("IncapTrabalho")))
                eSocialTsv.evtTSVInicio.trabalhador.dependente.Add(eSoc)

                ' Advances to the next dependent row.
                rsDep.MoveNext()
            End While

            Dim TemTelefone As Boolean = Not String.IsNullOrEmpty(CStr(rsFuncEnd.Item("Telefone")))
            Dim TemEmail As Boolean = Not String.IsNullOrEmpty(CStr(rsFuncEnd.Item("EMail")))

            If TemTelefone Or TemEmail Then
                eSocialTsv.evtTSVInicio.trabalhador.contato = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.T_contato

                If TemTelefone Then eSocialTsv.evtTSVInicio.trabalhador.contato.fonePrinc = Welralix.Sped.Esocial.Helpers.Telefone(CStr(rsFuncEnd.Item("DddTelefone")),
                                                                                                                                  CStr(rsFuncEnd.Item("Telefone")))
                If TemEmail Then eSocialTsv.evtTSVInicio.trabalhador.contato.emailPrinc = Welralix.Sped.Esocial.Helpers.ConvStr(rsFuncEnd.Item("EMail"))
            End If

            eSocialTsv.evtTSVInicio.infoTSVInicio = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.eSocialEvtTSVInicioInfoTSVInicio()
            eSocialTsv.evtTSVInicio.infoTSVInicio.cadIni = Welralix.Sped.Esocial.Helpers.ConvBool(Cadini)
            eSocialTsv.evtTSVInicio.infoTSVInicio.matricula = FuncHelper.MatriculaTrabalhador(func)
            eSocialTsv.evtTSVInicio.infoTSVInicio.codCateg = FuncHelper.CodCategArquivo(catTrab)
            ' dtInicio is always the real admission date, even when the event period was moved to
            ' the employer's start.
            eSocialTsv.evtTSVInicio.infoTSVInicio.dtInicio = CDate(func.FieldVal("Admissao"))

            ' natAtividade is sent only for these six categories.
            Select Case catTrab
                Case 201, 202, 401, 731, 734, 738
                    eSocialTsv.evtTSVInicio.infoTSVInicio.natAtividade = FuncHelper.ConvNaturezaAtividade(CStr(func.FieldVal("Vinculo")))
                    eSocialTsv.evtTSVInicio.infoTSVInicio.natAtividadeSpecified = True
            End Select

            ' For categories 901, 903 and 904, the job block needs a positive CodCargo. Every
            ' other category always sends it, even when the job is not found in Cargos, in which
            ' case the block stays empty.
            Dim tmpInfoComplementaresCargoFuncao As Boolean

            If catTrab = 901 OrElse catTrab = 903 OrElse catTrab = 904 Then
                tmpInfoComplementaresCargoFuncao = CInt(func.FieldVal("CodCargo")) > 0
            Else
                tmpInfoComplementaresCargoFuncao = True
            End If

            ' Categories 721, 722 and 771 always send remuneration. Any other category sends it
            ' only when ObterSalario found a positive value. Example: a salary of 0 outside those
            ' three means no remuneracao block.
            Dim tmpInfoComplementaresRemuneracao = If(catTrab = 721 OrElse catTrab = 722 OrElse catTrab = 771, True, wSalario > 0D)
            Dim tmpInfoComplementaresFGTS As Boolean = (catTrab = 721)
            Dim tmpProcessarInfoEstagiario As Boolean = (catTrab = 901)

            'Regras obrigatoriedade para setar o local de trabalho no InfoComplementares
            Dim tmpProcessarInfoEstagiarioLocalTrab As Boolean

            ' Categories that must carry the general workplace inside infoComplementares; every
            ' other category leaves it out.
            Select Case catTrab
                Case 200 To 299,
                    304,
                    305,
                    400 To 499,
                    721 To 723,
                    731,
                    734,
                    738,
                    761, 771,
                    901, 902, 906
                    tmpProcessarInfoEstagiarioLocalTrab = True
                Case Else
                    tmpProcessarInfoEstagiarioLocalTrab = False
            End Select

            ' The container is created when any of the five flags is set. Each block below writes
            ' into it only under one of these flags, so it always exists by the time it is used.
            If tmpInfoComplementaresCargoFuncao OrElse tmpInfoComplementaresRemuneracao OrElse
                tmpInfoComplementaresFGTS OrElse tmpProcessarInfoEstagiario OrElse
                tmpProcessarInfoEstagiarioLocalTrab Then
                eSocialTsv.evtTSVInicio.infoTSVInicio.infoComplementares = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.eSocialEvtTSVInicioInfoTSVInicioInfoComplementares
            End If

            If tmpInfoComplementaresCargoFuncao Then
                eSocialTsv.evtTSVInicio.infoTSVInicio.infoComplementares.cargoFuncao = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.eSocialEvtTSVInicioInfoTSVInicioInfoComplementaresCargoFuncao()

                If Not rsCargo.EOF Then
                    eSocialTsv.evtTSVInicio.infoTSVInicio.infoComplementares.cargoFuncao.nmCargo = Welralix.Sped.Esocial.Helpers.ConvStr(rsCargo.Item("Descricao"))
                    eSocialTsv.evtTSVInicio.infoTSVInicio.infoComplementares.cargoFuncao.CBOCargo = Welralix.Sped.Esocial.Helpers.ConvStr(rsCargo.Item("CBO"))
                End If
            End If

            If tmpInfoComplementaresRemuneracao Then
                eSocialTsv.evtTSVInicio.infoTSVInicio.infoComplementares.remuneracao = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.T_remuneracao()
                eSocialTsv.evtTSVInicio.infoTSVInicio.infoComplementares.remuneracao.vrSalFx = Welralix.Sped.Esocial.Helpers.ConvDec(wSalario, 2)
                eSocialTsv.evtTSVInicio.infoTSVInicio.infoComplementares.remuneracao.undSalFixo = FuncHelper.UnidadeSalarioFixo(CShort(func.FieldVal("TipoSalario")))
            End If

            If tmpInfoComplementaresFGTS Then
                eSocialTsv.evtTSVInicio.infoTSVInicio.infoComplementares.FGTS = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.eSocialEvtTSVInicioInfoTSVInicioInfoComplementaresFGTS()
                eSocialTsv.evtTSVInicio.infoTSVInicio.infoComplementares.FGTS.dtOpcFGTS = CDate(func.FieldVal("DataOpcao"))
            End If

            If tmpProcessarInfoEstagiario Then
                Dim rsEst = MyApp.db.ExecuteDataSet("SELECT * FROM FuncionarioEstagiario" &
                                                    $" WHERE FuncionarioID = {funcID}",
                                                    True,
                                                    Nothing)
                If Not rsEst.EOF Then
                    With eSocialTsv.evtTSVInicio.infoTSVInicio.infoComplementares
                        .infoEstagiario = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.T_infoEstagiario()
                        ' Enum.Parse takes the stored NatEstagio text as an enum member name or
                        ' number; any other text throws ArgumentException.
                        .infoEstagiario.natEstagio = CType(System.Enum.Parse(GetType(Welralix.Sped.Esocial.VersaoSimplificada.S2300.T_infoEstagiarioNatEstagio), CStr(rsEst.Item("NatEstagio"))),
                                                           Welralix.Sped.Esocial.VersaoSimplificada.S2300.T_infoEstagiarioNatEstagio)

                        ' Internship level 0 means no level, so nivEstagioSpecified stays False.
                        If CSByte(rsEst.Item("NivEstagio")) > 0 Then
                            .infoEstagiario.nivEstagio = CSByte(rsEst.Item("NivEstagio"))
                            .infoEstagiario.nivEstagioSpecified = True
                        End If

                        .infoEstagiario.areaAtuacao = Welralix.Sped.Esocial.Helpers.ConvStr(rsEst.Item("AreaAtuacao"))
                        .infoEstagiario.nrApol = Welralix.Sped.Esocial.Helpers.ConvStr(rsEst.Item("NrApolice"))
                        .infoEstagiario.dtPrevTerm = CDate(rsEst.Item("DtPrevTermino"))

                        .infoEstagiario.instEnsino = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.T_infoEstagiarioInstEnsino
                        .infoEstagiario.instEnsino.cnpjInstEnsino = Welralix.Sped.Esocial.Helpers.ConvStr(rsEst.Item("CnpjInstEnsino"))

                        ' The institution's name and address are sent only when it has no CNPJ.
                        ' With a CNPJ, only the number goes out.
                        If String.IsNullOrEmpty(.infoEstagiario.instEnsino.cnpjInstEnsino) Then
                            .infoEstagiario.instEnsino.nmRazao = Welralix.Sped.Esocial.Helpers.ConvStr(rsEst.Item("NomeInstEnsino"))

                            Dim rsEnder As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT * FROM Enderecos" &
                                                                                     $" WHERE EnderecoID = {rsEst.Item("InstEnsinoEnderecoId")}",
                                                                                     True,
                                                                                     Nothing)
                            If Not rsEnder.EOF Then
                                .infoEstagiario.instEnsino.dscLograd = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("Logradouro"))
                                .infoEstagiario.instEnsino.nrLograd = FuncHelper.NumeroLogradouro(CStr(rsEnder.Item("PosicaoDeterminante")))
                                .infoEstagiario.instEnsino.bairro = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("Bairro"))
                                .infoEstagiario.instEnsino.cep = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("CEP"))
                                .infoEstagiario.instEnsino.codMunic = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("CodMunicipio"))
                                .infoEstagiario.instEnsino.uf = Welralix.Sped.Esocial.Helpers.ConvUfEnum(CStr(rsEnder.Item("UF")))
                                .infoEstagiario.instEnsino.ufSpecified = True
                            End If
                        End If

                        ' The integration agent and supervisor blocks each appear only when their
                        ' document column is non-empty.
                        If Not String.IsNullOrEmpty(CStr(rsEst.Item("CnpjAgntInteg"))) Then
                            .infoEstagiario.ageIntegracao = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.T_infoEstagiarioAgeIntegracao
                            .infoEstagiario.ageIntegracao.cnpjAgntInteg = Welralix.Sped.Esocial.Helpers.ConvStr(rsEst.Item("CnpjAgntInteg"))
                        End If

                        If Not String.IsNullOrEmpty(CStr(rsEst.Item("CpfSupervisor"))) Then
                            .infoEstagiario.supervisorEstagio = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.T_infoEstagiarioSupervisorEstagio
                            .infoEstagiario.supervisorEstagio.cpfSupervisor = Welralix.Sped.Esocial.Helpers.ConvStr(rsEst.Item("CpfSupervisor"))
                        End If

                    End With
                End If
            End If

            If tmpProcessarInfoEstagiarioLocalTrab Then
                With eSocialTsv.evtTSVInicio.infoTSVInicio.infoComplementares
                    .localTrabGeral = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.T_localTrabGeral()
                    .localTrabGeral.tpInsc = CSByte(rsEmp.Item("TpInscEstab"))
                    .localTrabGeral.nrInsc = Welralix.Sped.Esocial.Helpers.FiltrarNumeros(CStr(rsEmp.Item("NrInscEstab")))
                End With
            End If

            Dim dtInicioAfast As Date
            Dim codMotAfast As String
            ' The placeholder date is earlier than any real start, so Afastado measures the
            ' absence against the employer's non-periodic start.
            If Afastado(func, #1/1/1900#, dtInicioAfast, codMotAfast) Then
                eSocialTsv.evtTSVInicio.infoTSVInicio.afastamento = New Welralix.Sped.Esocial.VersaoSimplificada.S2300.eSocialEvtTSVInicioInfoTSVInicioAfastamento()
                eSocialTsv.evtTSVInicio.infoTSVInicio.afastamento.dtIniAfast = dtInicioAfast
                eSocialTsv.evtTSVInicio.infoTSVInicio.afastamento.codMotAfast = codMotAfast
            End If

            mGuia.GerenciadorLote.AdicionarEvento(eSocialTsv, mGuia.DbEvento)
            Return True
        End Function

        ''' <summary>
        ''' Builds evtTSVAltContr for the same worker population as evtTSVInicio. The worker is
        ''' identified by CPF plus either registration or category. The alteration date comes from
        ''' the options. infoComplementares is chosen by flags matching evtTSVInicio, except that
        ''' FGTS is not handled and the container test uses three of the four flags.
        ''' </summary>
        Private Function GerarRegistro2306(item As ItemFiltro, func As IRecordset) As Boolean
            Dim funcID As Integer = CInt(func.FieldVal("FuncionarioID"))
            Dim rsFuncDocs As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {funcID}",
                                                                        True,
                                                                        Nothing)
            Dim rsEmp As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT TpInscEmpr, NrInscEmpr, TpInscEstab, NrInscEstab, EnderecoID, NatJuridica" &
                                                                   $" FROM Empresas WHERE Empresa = {func.FieldVal("Empresa")}",
                                                                   True,
                                                                   Nothing)
            Dim rsCargo As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT Descricao, CBO" &
                                                                     $" FROM Cargos WHERE Cargo = {func.FieldVal("CodCargo")}",
                                                                     True,
                                                                     Nothing)
            Dim catTrab As Short = CShort(func.FieldVal("CategTrabalhadorEsocial"))
            Dim wSalario As Decimal = ObterSalario(funcID, CShort(func.FieldVal("TipoSalario")))
            Dim cnpjSind As String = Nothing
            Dim mesDissidio As SByte
            ' The union information is read here but never placed in this event.
            FuncHelper.ObterInfoSind(CShort(func.FieldVal("Sindicato")),
                                     CShort(func.FieldVal("Empresa")),
                                     cnpjSind,
                                     mesDissidio)

            ' Period and dtAlteracao both come from Opções.DtAlteracao.
            mGuia.CriarDbEvento(item.IdRegistroWelralix,
                                FuncHelper.DescRegistro(func, True, Nothing),
                                Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(Opções.DtAlteracao),
                                FolhaHelper.IndApuracao.Mensal,
                                0)

            Dim eSocialTsv = New Welralix.Sped.Esocial.VersaoSimplificada.S2306.eSocial()
            eSocialTsv.evtTSVAltContr = New Welralix.Sped.Esocial.VersaoSimplificada.S2306.eSocialEvtTSVAltContr()
            eSocialTsv.evtTSVAltContr.Id = mGuia.DbEvento.IdEvento

            eSocialTsv.evtTSVAltContr.ideEvento = New Welralix.Sped.Esocial.VersaoSimplificada.S2306.T_ideEvento_trab()
            eSocialTsv.evtTSVAltContr.ideEvento.indRetif = Welralix.Sped.Esocial.IndiceRetificacao.Original
            eSocialTsv.evtTSVAltContr.ideEvento.tpAmb = Welralix.Sped.Esocial.IdeEvento.Ambiente
            eSocialTsv.evtTSVAltContr.ideEvento.procEmi = Welralix.Sped.Esocial.IdeEvento.ProcessoEmissao
            eSocialTsv.evtTSVAltContr.ideEvento.verProc = Welralix.Sped.Esocial.IdeEvento.VersaoAplicativoEmissor

            eSocialTsv.evtTSVAltContr.ideEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S2306.T_ideEmpregador()
            eSocialTsv.evtTSVAltContr.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            eSocialTsv.evtTSVAltContr.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

            eSocialTsv.evtTSVAltContr.ideTrabSemVinculo = New Welralix.Sped.Esocial.VersaoSimplificada.S2306.T_ideTrabSemVinculo()
            eSocialTsv.evtTSVAltContr.ideTrabSemVinculo.cpfTrab = Welralix.Sped.Esocial.Helpers.ConvStr(rsFuncDocs.Item("CPF"))

            ' A filled MatriculaEsocial sends the registration; an empty one sends the category
            ' code instead, and exactly one of the two is present.
            If Not String.IsNullOrEmpty(CStr(func.FieldVal("MatriculaEsocial"))) Then   'tpins=3 tem matricula; tpins=4 tem codCateg
                eSocialTsv.evtTSVAltContr.ideTrabSemVinculo.matricula = FuncHelper.MatriculaTrabalhador(func)
            Else
                eSocialTsv.evtTSVAltContr.ideTrabSemVinculo.codCateg = FuncHelper.CodCategArquivo(catTrab)
            End If

            eSocialTsv.evtTSVAltContr.infoTSVAlteracao = New Welralix.Sped.Esocial.VersaoSimplificada.S2306.eSocialEvtTSVAltContrInfoTSVAlteracao()
            eSocialTsv.evtTSVAltContr.infoTSVAlteracao.dtAlteracao = Opções.DtAlteracao

            Select Case catTrab
                Case 201, 202, 401, 731, 734, 738
                    eSocialTsv.evtTSVAltContr.infoTSVAlteracao.natAtividade = FuncHelper.ConvNaturezaAtividade(CStr(func.FieldVal("Vinculo")))
                    eSocialTsv.evtTSVAltContr.infoTSVAlteracao.natAtividadeSpecified = True
            End Select

            Dim tmpInfoComplementaresCargoFuncao As Boolean

            If catTrab = 901 OrElse catTrab = 903 OrElse catTrab = 904 Then
                tmpInfoComplementaresCargoFuncao = CInt(func.FieldVal("CodCargo")) > 0
            Else
                tmpInfoComplementaresCargoFuncao = True
            End If

            ' Same remuneration rule as evtTSVInicio: forced for 721, 722 and 771, otherwise only
            ' with a positive salary.
            Dim tmpInfoComplementaresRemuneracao As Boolean = If(catTrab = 721 OrElse catTrab = 722 OrElse catTrab = 771, True, wSalario > 0D)
            Dim tmpProcessarInfoEstagiario As Boolean = (catTrab = 901)

            'Regras obrigatoriedade para setar o local de trabalho no InfoComplementares
            Dim tmpProcessarInfoEstagiarioLocalTrab As Boolean

            Select Case catTrab
                Case 200 To 299,
                    304,
                    305,
                    400 To 499,
                    721 To 723,
                    731,
                    734,
                    738,
                    761, 771,
                    901, 902, 906
                    tmpProcessarInfoEstagiarioLocalTrab = True
                Case Else
                    tmpProcessarInfoEstagiarioLocalTrab = False
            End Select

            ' The workplace flag is left out of this test, yet the container still exists when it
            ' is needed. Every category in the workplace list either is 901, which sets the
            ' trainee flag, or is outside 901/903/904, which sets the job flag.
            If tmpInfoComplementaresCargoFuncao Or tmpInfoComplementaresRemuneracao Or
                tmpProcessarInfoEstagiario Then
                eSocialTsv.evtTSVAltContr.infoTSVAlteracao.infoComplementares = New Welralix.Sped.Esocial.VersaoSimplificada.S2306.eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementares
            End If

            If tmpInfoComplementaresCargoFuncao Then
                eSocialTsv.evtTSVAltContr.infoTSVAlteracao.infoComplementares.cargoFuncao = New Welralix.Sped.Esocial.VersaoSimplificada.S2306.eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresCargoFuncao()
                If Not rsCargo.EOF Then
                    eSocialTsv.evtTSVAltContr.infoTSVAlteracao.infoComplementares.cargoFuncao.nmCargo = Welralix.Sped.Esocial.Helpers.ConvStr(rsCargo.Item("Descricao"))
                    eSocialTsv.evtTSVAltContr.infoTSVAlteracao.infoComplementares.cargoFuncao.CBOCargo = Welralix.Sped.Esocial.Helpers.ConvStr(rsCargo.Item("CBO"))
                End If
            End If

            If tmpInfoComplementaresRemuneracao Then
                eSocialTsv.evtTSVAltContr.infoTSVAlteracao.infoComplementares.remuneracao = New Welralix.Sped.Esocial.VersaoSimplificada.S2306.T_remuneracao()
                eSocialTsv.evtTSVAltContr.infoTSVAlteracao.infoComplementares.remuneracao.vrSalFx = Welralix.Sped.Esocial.Helpers.ConvDec(wSalario, 2)
                eSocialTsv.evtTSVAltContr.infoTSVAlteracao.infoComplementares.remuneracao.undSalFixo = FuncHelper.UnidadeSalarioFixo(CShort(func.FieldVal("TipoSalario")))
            End If

            If tmpProcessarInfoEstagiario Then
                Dim rsEst = MyApp.db.ExecuteDataSet("SELECT *" &
                                                    " FROM FuncionarioEstagiario" &
                                                    $" WHERE FuncionarioID = {funcID}",
                                                    True,
                                                    Nothing)
                If Not rsEst.EOF Then
                    With eSocialTsv.evtTSVAltContr.infoTSVAlteracao.infoComplementares
                        .infoEstagiario = New Welralix.Sped.Esocial.VersaoSimplificada.S2306.T_infoEstagiario()
                        .infoEstagiario.natEstagio = CType(System.Enum.Parse(GetType(Welralix.Sped.Esocial.VersaoSimplificada.S2306.T_infoEstagiarioNatEstagio), CStr(rsEst.Item("NatEstagio"))),
                                                           Welralix.Sped.Esocial.VersaoSimplificada.S2306.T_infoEstagiarioNatEstagio)
                        If CSByte(rsEst.Item("NivEstagio")) > 0 Then
                            .infoEstagiario.nivEstagio = CSByte(rsEst.Item("NivEstagio"))
                            .infoEstagiario.nivEstagioSpecified = True
                        End If
                        .infoEstagiario.areaAtuacao = Welralix.Sped.Esocial.Helpers.ConvStr(rsEst.Item("AreaAtuacao"))
                        .infoEstagiario.nrApol = Welralix.Sped.Esocial.Helpers.ConvStr(rsEst.Item("NrApolice"))
                        .infoEstagiario.dtPrevTerm = CDate(rsEst.Item("DtPrevTermino"))
                        .infoEstagiario.instEnsino = New Welralix.Sped.Esocial.VersaoSimplificada.S2306.T_infoEstagiarioInstEnsino()
                        ' Unlike evtTSVInicio, the institution name and address are sent even when
                        ' a CNPJ is present.
                        .infoEstagiario.instEnsino.cnpjInstEnsino = Welralix.Sped.Esocial.Helpers.ConvStr(rsEst.Item("CnpjInstEnsino"))
                        .infoEstagiario.instEnsino.nmRazao = Welralix.Sped.Esocial.Helpers.ConvStr(rsEst.Item("NomeInstEnsino"))
                        Dim rsEnder = MyApp.db.ExecuteDataSet("SELECT * FROM Enderecos" &
                                                              $" WHERE EnderecoID = {rsEst.Item("InstEnsinoEnderecoId")}",
                                                              True,
                                                              Nothing)
                        If Not rsEnder.EOF Then
                            .infoEstagiario.instEnsino.dscLograd = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("Logradouro"))
                            .infoEstagiario.instEnsino.nrLograd = FuncHelper.NumeroLogradouro(CStr(rsEnder.Item("PosicaoDeterminante")))
                            .infoEstagiario.instEnsino.bairro = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("Bairro"))
                            .infoEstagiario.instEnsino.cep = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("CEP"))
                            .infoEstagiario.instEnsino.codMunic = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder.Item("CodMunicipio"))
                            .infoEstagiario.instEnsino.uf = Welralix.Sped.Esocial.Helpers.ConvUfEnum(CStr(rsEnder.Item("UF")))
                        End If

                        If Not String.IsNullOrEmpty(CStr(rsEst.Item("CnpjAgntInteg"))) Then
                            .infoEstagiario.ageIntegracao = New Welralix.Sped.Esocial.VersaoSimplificada.S2306.T_infoEstagiarioAgeIntegracao()
                            .infoEstagiario.ageIntegracao.cnpjAgntInteg = Welralix.Sped.Esocial.Helpers.ConvStr(rsEst.Item("CnpjAgntInteg"))
                        End If

                        If Not String.IsNullOrEmpty(CStr(rsEst.Item("CpfSupervisor"))) Then
                            .infoEstagiario.supervisorEstagio = New Welralix.Sped.Esocial.VersaoSimplificada.S2306.T_infoEstagiarioSupervisorEstagio()
                            .infoEstagiario.supervisorEstagio.cpfSupervisor = Welralix.Sped.Esocial.Helpers.ConvStr(rsEst.Item("CpfSupervisor"))
                        End If

                    End With
                End If
            End If

            ' The general workplace uses the company's Estab inscription, with non-digits removed.
            If tmpProcessarInfoEstagiarioLocalTrab Then
                With eSocialTsv.evtTSVAltContr.infoTSVAlteracao.infoComplementares
                    .localTrabGeral = New Welralix.Sped.Esocial.VersaoSimplificada.S2306.T_localTrabGeral()
                    .localTrabGeral.tpInsc = CSByte(rsEmp.Item("TpInscEstab"))
                    .localTrabGeral.nrInsc = Welralix.Sped.Esocial.Helpers.FiltrarNumeros(CStr(rsEmp.Item("NrInscEstab")))
                End With
            End If

            ' Queued with the DbEvento created above; the method always returns True once it gets
            ' here.
            mGuia.GerenciadorLote.AdicionarEvento(eSocialTsv, mGuia.DbEvento)
            Return True
        End Function

    End Class

End Namespace
