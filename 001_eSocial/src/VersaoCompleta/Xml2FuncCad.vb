Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.Helpers
Imports eSocial.VersaoCompleta
Imports S2190 = Welralix.Sped.Esocial.VersaoCompleta.S2190
Imports S2200 = Welralix.Sped.Esocial.VersaoCompleta.S2200
Imports S2205 = Welralix.Sped.Esocial.VersaoCompleta.S2205
Imports S2206 = Welralix.Sped.Esocial.VersaoCompleta.S2206
Imports S2300 = Welralix.Sped.Esocial.VersaoCompleta.S2300
Imports S2306 = Welralix.Sped.Esocial.VersaoCompleta.S2306

Namespace VersaoCompleta
    ''' <summary>
    ''' Builds the eSocial worker registration events (S-2190, S-2200, S-2205, S-2206, S-2300 and
    ''' S-2306) from the employee tables and queues them in one batch. GerarXml checks the filter,
    ''' loads the two salary codes into the shared fields and creates the batch manager, then passes
    ''' each filter item to GerarRegistroAdequado. That method loads the Funcionarios row and picks
    ''' one builder by the guide's event type. Every builder first calls mGuia.CriarDbEvento,
    ''' because the XML Id is read from mGuia.DbEvento, then fills the typed event tree from related
    ''' tables and hands tree and DbEvento to GerenciadorLote.AdicionarEvento. A False from any step
    ''' ends the run.
    ''' </summary>
    Friend Class Xml2FuncCad
        Inherits XmlEventoBase

        ''' <summary>
        ''' Set by GerarXml from MonitorCodigos before any event is built. ObterSalario reads it, so
        ''' it holds 0 until GerarXml has run. Being Shared, it is common to all instances.
        ''' </summary>
        Private Shared _codSalarioProLabore As Short

        ''' <summary>
        ''' Companion of _codSalarioProLabore, filled in the same GerarXml step from the CodProLab2
        ''' column and read by ObterSalario for the autonomous salary type. It is also Shared, so
        ''' every instance sees the value loaded by the most recent run, and it is 0 before any run.
        ''' </summary>
        Private Shared _codSalarioAutonomo As Short

        ''' <summary>
        ''' Reads the fixed-salary entry whose code matches the salary type. Pro-labore and
        ''' autonomous types use the codes loaded from MonitorCodigos, and every other type uses
        ''' entry 1. When no row matches, the result is 0.
        ''' </summary>
        Private Shared Function ObterSalario(funcId As Integer, tpSalario As Short) As Decimal

            ' Lancamento code to look up. For example, with CodProLab1 loaded as 50, a pro-labore
            ' worker is searched under code 50, while a worker of any other salary type except
            ' autonomous is searched under code 1, whatever MonitorCodigos holds.
            Dim codLanc As Short

            Select Case tpSalario
                Case MainShared.ETipoSalario.qiProLabore : codLanc = _codSalarioProLabore
                Case MainShared.ETipoSalario.qiAutonomo : codLanc = _codSalarioAutonomo
                Case Else : codLanc = 1
            End Select

            ' Both values are numeric and are interpolated straight into the SQL text. TOP 1 with
            ' no ORDER BY means that when an employee has several rows with the same code, one of
            ' them is returned and the rest are ignored.
            Dim valor = MyApp.db.ExecuteScalar("SELECT TOP 1 Valor FROM FuncionarioLancamentos" &
                                               $" WHERE FuncionarioID = {funcId}" &
                                               $" AND Codigo = {codLanc}")

            ' When the query yields Nothing, the If operator substitutes 0D before CDec; otherwise
            ' the Valor column is converted from whatever type it returns. Callers therefore never
            ' get Nothing, and 0 stands both for no row and for a stored zero.
            Return CDec(If(valor, 0D))

        End Function

        ''' <summary>
        ''' Returns False with a message when the filter is empty. The first item that fails stops
        ''' the loop and the run returns False, so later items are not built.
        ''' </summary>
        Protected Overrides Function GerarXml() As Boolean

            ' The empty filter is checked before anything else, so no codes are loaded, no batch
            ' manager is created and the message on mGuia is the only effect.
            If mGuia.Filtro.Count = 0 Then
                mGuia.MsgRotinaCriacaoXml = "Nenhum funcionário para enviar."
                Return False
            End If

            ' The codes are reloaded on every run and must be in place before the loop, because
            ' every event that carries a salary calls ObterSalario.
            Using rsLanc = MyApp.db.ExecuteDataSet("SELECT CodProLab1, CodProLab2 FROM MonitorCodigos", True, Nothing)
                ' Values come from the current row of MonitorCodigos and are narrowed to Short
                ' with CShort, which throws if a stored code does not fit the Short range.
                _codSalarioProLabore = CShort(rsLanc("CodProLab1"))
                _codSalarioAutonomo = CShort(rsLanc("CodProLab2"))
            End Using

            ' One batch manager is created per run, and every event below is added to it.
            mGuia.CriarGerenciadorLote(GrupoEnvio.EventosNaoPeriodicos)

            ' Items are processed in filter order. Each builder adds its event to the batch before
            ' returning True, so when a later item fails, the events of earlier items are already
            ' in the batch while GerarXml still returns False.
            For Each item In mGuia.Filtro

                If Not GerarRegistroAdequado(item) Then Return False

            Next


            ' Reached only when every filter item produced an event.
            Return True

        End Function

        ''' <summary>
        ''' Returns False when the employee row is missing or the event type has no builder here.
        ''' Either case stops the whole run in GerarXml.
        ''' </summary>
        Private Function GerarRegistroAdequado(item As ItemFiltro) As Boolean

            'Buscando da tabela de funcionários pois o id preenchido no filtro é o id do welralix
            Dim rsFunc = MyApp.db.ExecuteDataSet($"SELECT * FROM Funcionarios WHERE FuncionarioID = {item.IdRegistroWelralix}", True, Nothing)
            ' No message is set here, unlike the empty-filter case in GerarXml, so the caller sees
            ' only the False result.
            If rsFunc.RecordCount = 0 Then Return False

            ' Every builder takes the filter item and the employee recordset loaded above, so the
            ' Funcionarios query runs once per item whichever event is built.
            Dim rotina As Func(Of ItemFiltro, IRecordset, Boolean) = Nothing

            ' The builder is chosen from mGuia.TipoEvento, not from anything on the item.
            ' InicioNaoPeriodicos selects the preliminary admission builder for S-2190.
            Select Case mGuia.TipoEvento

                'construído
                Case EsocialTipoEvento.InicioNaoPeriodicos : rotina = AddressOf GerarRegistro2190

                'construído
                Case EsocialTipoEvento.S2200 : rotina = AddressOf GerarRegistro2200

                'construído
                Case EsocialTipoEvento.S2205 : rotina = AddressOf GerarRegistro2205

                'construído
                Case EsocialTipoEvento.S2206 : rotina = AddressOf GerarRegistro2206

                'construído
                Case EsocialTipoEvento.S2300 : rotina = AddressOf GerarRegistro2300

                'construído
                Case EsocialTipoEvento.S2306 : rotina = AddressOf GerarRegistro2306

            End Select

            ' An event type without a case leaves rotina as Nothing; returning False here stops
            ' GerarXml at the current item.
            If rotina Is Nothing Then Return False

            ' Every builder in this class returns True once its event is queued, so a False from
            ' this method can only come from its own two checks; exceptions inside a builder reach
            ' the caller directly, since nothing here catches them.
            Return rotina(item, rsFunc)

        End Function

        ''' <summary>
        ''' Preliminary admission carries only CPF, birth date and admission date, and its period
        ''' comes from the admission date.
        ''' </summary>
        Private Function GerarRegistro2190(item As ItemFiltro, func As IRecordset) As Boolean

            ' Only the CPF column is read, as it is the single document field this event needs.
            Dim rsDoc = MyApp.db.ExecuteDataSet($"SELECT CPF FROM FuncionarioDocumentos WHERE FuncionarioID = {func("FuncionarioID")}", True, Nothing)

            ' CriarDbEvento must run before the event tree is built, because the tree's Id is read
            ' from mGuia.DbEvento.IdEvento. The period comes straight from the admission date with
            ' no clamp to the start of non-periodic events, unlike S-2200 and S-2300, and no
            ' rectification text is passed to DescRegistro.
            mGuia.CriarDbEvento(item.IdRegistroWelralix,
                                FuncHelper.DescRegistro(func, True, Nothing),
                                ConvDtPeriodo(CDate(func("Admissao"))),
                                Nothing, 0)

            ' No indRetif or receipt is set in this identification block. Birth and admission
            ' dates are copied from the Funcionarios row as stored.
            Dim x As New S2190.eSocial With {
                .evtAdmPrelim = New S2190.eSocialEvtAdmPrelim With {
                    .Id = mGuia.DbEvento.IdEvento,
                    .ideEvento = New S2190.TIdeCadastro With {
                        .tpAmb = IdeEvento.Ambiente,
                        .procEmi = IdeEvento.ProcessoEmissao,
                        .verProc = IdeEvento.VersaoAplicativoEmissor
                    },
                    .ideEmpregador = New S2190.TEmpregador With {
                        .tpInsc = mGuia.Empregador.TipoInscricaoArquivo,
                        .nrInsc = mGuia.Empregador.NrInscricaoArquivo
                    },
                    .infoRegPrelim = New S2190.eSocialEvtAdmPrelimInfoRegPrelim With {
                        .cpfTrab = ConvStr(rsDoc("CPF")),
                        .dtNascto = CDate(func("Nascimento")),
                        .dtAdm = CDate(func("Admissao"))
                    }
                }
            }

            ' The tree is queued together with the DbEvento created for this item, so this call
            ' has to come after CriarDbEvento and before the next item creates its own.
            mGuia.GerenciadorLote.AdicionarEvento(x, mGuia.DbEvento)

            Return True

        End Function

        ''' <summary>
        ''' Admission event. Its worker block is repeated in GerarRegistro2205 and
        ''' GerarRegistro2300, so changes to the mapping apply to all three.
        ''' </summary>
        Private Function GerarRegistro2200(item As ItemFiltro, func As IRecordset) As Boolean

            ' The employee id is read once as Integer and reused in every related query and in
            ' ObterSalario.
            Dim funcId = CInt(func("FuncionarioID"))
            Dim nrReciboAdmPrelim As String = Nothing
            Dim nrReciboEvento As String = Nothing
            ' Starts as an original event; only the rectification branch below changes it, and the
            ' value drives both indRetif and the wording passed through DescRetif to DescRegistro.
            Dim tipoRetif = IndiceRetificacao.Original

            ' The origin check comes first. A receipt that came from the preliminary admission
            ' (S-2190) is sent as nrRecInfPrelim, and the event stays new. Only otherwise does a
            ' rectification put the receipt in nrRecibo and mark indRetif as a rectification.
            If item.OrigemRecibo = EsocialTipoEvento.InicioNaoPeriodicos Then

                nrReciboAdmPrelim = item.NrReciboEvento

            ElseIf item.Retificacao Then

                nrReciboEvento = item.NrReciboEvento
                tipoRetif = IndiceRetificacao.Retificacao

            End If

            ' Every document, birth, foreign-worker and deficiency field below comes from this
            ' single FuncionarioDocumentos row.
            Dim rsDoc = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {funcId}", True, Nothing)
            Dim rsEnd = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioEndereco WHERE FuncionarioID = {funcId}", True, Nothing)
            ' The address id is taken from the current FuncionarioEndereco row. When no Enderecos
            ' row matches, the address block below is skipped.
            Dim rsEndFunc = MyApp.db.ExecuteDataSet($"SELECT * FROM Enderecos WHERE EnderecoID = {rsEnd("EnderecoID")}", True, Nothing)
            ' Unlike the S-2300 builder, every dependant row of the employee is loaded here,
            ' whatever its IRRF or family-allowance flags.
            Dim rsDep = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDependentes WHERE FuncionarioID = {funcId}", True, Nothing)

            ' Only these five company columns are needed: the employer inscription for the service
            ' taker of category 106, the establishment inscription for localTrabGeral, and the
            ' address id for categories 104 and 106.
            Const flds As String = "TpInscEmpr, NrInscEmpr, TpInscEstab, NrInscEstab, EnderecoID"
            Dim rsEmp As IRecordset = MyApp.db.ExecuteDataSet($"SELECT {flds} FROM Empresas WHERE Empresa = {func("Empresa")}", True, Nothing)

            '2.11.1 - Informações do contrato/local de trabalho
            Dim salario = ObterSalario(funcId, CShort(func("TipoSalario")))

            ' nrCnpjSind and mesDissidio start as Nothing and 0 and are read only after
            ' ObterInfoSind supplies them from the union and company codes. The CNPJ feeds both
            ' cnpjSindCategProf and the union-membership block; the month feeds dtBase.
            Dim nrCnpjSind As String = Nothing
            Dim mesDissidio As SByte
            FuncHelper.ObterInfoSind(CShort(func("Sindicato")), CShort(func("Empresa")), nrCnpjSind, mesDissidio)

            ' These four are outputs of ConvTipoAdmissao. tpInscAnt, cnpjEmpregAnt and matricAnt
            ' are used only in the sucessaoVinc group for admission types 2 to 4, while dtTransf
            ' also moves the reference date and the date the leave check compares against.
            Dim tpInscAnt As SByte
            Dim cnpjEmpregAnt As String = Nothing
            Dim matricAnt As String = Nothing
            Dim dtTransf As Date

            'eSocial 1.3.RC01. Calcula na primeira utilização, ou a primeira que violar o período de referência (63 dias)
            Dim tpEnvioAdmissionais = FuncHelper.ConvTipoAdmissao(func("TipoAdmissao"),
                                                                  funcId,
                                                                  tpInscAnt,
                                                                  cnpjEmpregAnt, matricAnt,
                                                                  dtTransf)

            ' A transfer date later than the admission becomes the reference date. An unset Date
            ' (MinValue) never wins this comparison. infoCeletista.dtAdm below still uses the
            ' recorded admission date.
            Dim dtAdmissao = CDate(func("Admissao"))
            ' For example, an admission in March with a transfer in June of the next year gives a
            ' reference date in that June, so both the period and the initial-load test below use
            ' June.
            If dtTransf > dtAdmissao Then dtAdmissao = dtTransf

            ' An admission before the start of non-periodic events is reported as an initial load
            ' (cadIni true). Its period becomes the start date, and indPriEmpr and matricAnt are
            ' left out. For example, an admission two years before the start date reports the
            ' start date's period, while one after it reports its own date.
            Dim admPrelimAntesInicio = dtAdmissao < mGuia.Empregador.DtInicioEsocialNaoPeriodicos
            Dim dtIniEsocialEvento = If(admPrelimAntesInicio, mGuia.Empregador.DtInicioEsocialNaoPeriodicos, dtAdmissao)

            ' DescRetif adds the rectification wording to the stored description when tipoRetif is
            ' a rectification. The event must exist before the tree, since the tree's Id reads
            ' mGuia.DbEvento.IdEvento.
            mGuia.CriarDbEvento(item.IdRegistroWelralix,
                                FuncHelper.DescRegistro(func, True, FuncHelper.DescRetif(tipoRetif)),
                                ConvDtPeriodo(dtIniEsocialEvento),
                                Nothing, 0)

            ' indRetif carries tipoRetif, and nrRecibo is ConvStr of the receipt, which stays
            ' Nothing both for an original event and for one linked to a preliminary admission.
            ' Identity fields come from Funcionarios except the CPF, which comes from the
            ' documents row.
            Dim x = New S2200.eSocial With {
                .evtAdmissao = New S2200.eSocialEvtAdmissao With {
                    .Id = mGuia.DbEvento.IdEvento,
                    .ideEvento = New S2200.TIdeEveTrab With {
                        .indRetif = CSByte(tipoRetif),
                        .nrRecibo = ConvStr(nrReciboEvento),
                        .tpAmb = IdeEvento.Ambiente,
                        .procEmi = IdeEvento.ProcessoEmissao,
                        .verProc = IdeEvento.VersaoAplicativoEmissor
                    },
                    .ideEmpregador = New S2200.TEmpregador With {
                        .tpInsc = mGuia.Empregador.TipoInscricaoArquivo,
                        .nrInsc = mGuia.Empregador.NrInscricaoArquivo
                    },
                    .trabalhador = New S2200.eSocialEvtAdmissaoTrabalhador With {
                        .cpfTrab = ConvStr(rsDoc("CPF")),
                        .nisTrab = FuncHelper.NisTrabalhador(func, rsDoc),
                        .nmTrab = ConvStr(func("Nome")),
                        .sexo = ConvSexo(CByte(func("Sexo"))),
                        .racaCor = ConvRacaCor(CStr(func.FieldVal("Raca"))),
                        .grauInstr = ConvGrauInstrucao(CByte(func.FieldVal("Instrucao")))
                    }
                }
            }

            ' Marital status 0 leaves estCivSpecified false, so the element is omitted.
            If CByte(func("EstCivil")) > 0 Then
                x.evtAdmissao.trabalhador.estCiv = ConvEstadoCivil(CByte(func.FieldVal("EstCivil")))
                x.evtAdmissao.trabalhador.estCivSpecified = True
            End If

            ' indPriEmpr is left out for initial loads. Otherwise it is true only for TipoAdmissao
            ' 1.
            If Not admPrelimAntesInicio Then

                ' Val reads the leading number, so "01" also counts as 1, while empty text gives 0
                ' and therefore false.
                x.evtAdmissao.trabalhador.indPriEmpr = ConvBool(Val(func("TipoAdmissao")) = 1)

            End If

            ' nascimento has to exist at this point because the birth fields below are set on it
            ' one at a time.
            x.evtAdmissao.trabalhador.nascimento = New S2200.eSocialEvtAdmissaoTrabalhadorNascimento With {
                .dtNascto = CDate(func("Nascimento"))
            }

            ' The birth country comes from the foreign origin in the documents when that is
            ' filled, otherwise from nationality. paisNac always comes from nationality. The
            ' municipality of birth is sent only for Brazil, and the foreign-worker block below
            ' keys on paisNac, not on the birth country.
            Dim nacionalidade As String

            If Not String.IsNullOrEmpty(CStr(rsDoc("EstrangeiroPaisOrigem"))) Then
                nacionalidade = MyApp.ListasFixas.RetornarPaisEsocial(CStr(rsDoc("EstrangeiroPaisOrigem")))
            Else
                nacionalidade = MyApp.ListasFixas.RetornarPaisEsocial(CStr(func("Nacionalidade")))
            End If

            ' The test uses the birth country computed above, so a worker whose
            ' EstrangeiroPaisOrigem names another country gets no codMunic even when Nacionalidade
            ' maps to Brazil.
            If FuncHelper.PaisBrasil(nacionalidade) Then
                x.evtAdmissao.trabalhador.nascimento.codMunic = ConvStr(rsDoc("CodMunicipioNascimento"))
            End If

            ' UF and, below, the mother's and father's names are each set only when the column is
            ' non-empty, so empty text leaves the element out instead of sending an empty value.
            If Not String.IsNullOrEmpty(CStr(rsDoc("UFNaturalidade"))) Then x.evtAdmissao.trabalhador.nascimento.uf = ConvStr(rsDoc("UFNaturalidade"))

            x.evtAdmissao.trabalhador.nascimento.paisNascto = nacionalidade
            x.evtAdmissao.trabalhador.nascimento.paisNac = MyApp.ListasFixas.RetornarPaisEsocial(CStr(func("Nacionalidade")))

            If Not String.IsNullOrEmpty(CStr(rsDoc("NomeMae"))) Then x.evtAdmissao.trabalhador.nascimento.nmMae = ConvStr(rsDoc("NomeMae"))
            If Not String.IsNullOrEmpty(CStr(rsDoc("NomePai"))) Then x.evtAdmissao.trabalhador.nascimento.nmPai = ConvStr(rsDoc("NomePai"))

            ' Val reads only the leading number, so a document counts as present when its number
            ' starts with a nonzero value. "12.345" counts, while "AB123" and empty text do not.
            ' The container is created only when at least one document is present, and each child
            ' below is guarded by the same flag.
            Dim rgCtps = (Val(rsDoc("CartProf")) > 0)
            Dim rgRic = (Val(rsDoc("RicNr")) > 0)
            Dim rgRg = (Val(rsDoc("RG")) > 0)
            Dim rgRne = (Val(rsDoc("RneNr")) > 0)
            Dim rgOc = (Val(rsDoc("OcNr")) > 0)
            Dim rgCnh = (Val(rsDoc("CNHNumero")) > 0)

            If rgCtps Or rgRic Or rgRg Or rgRne Or rgOc Or rgCnh Then

                x.evtAdmissao.trabalhador.documentos = New S2200.eSocialEvtAdmissaoTrabalhadorDocumentos
            End If

            ' The CTPS block has no date, so number, series and UF are sent as stored, including
            ' an empty series or UF.
            If rgCtps Then

                x.evtAdmissao.trabalhador.documentos.CTPS = New S2200.TCtps With {
                    .nrCtps = ConvStr(rsDoc("CartProf")),
                    .serieCtps = ConvStr(rsDoc("CartProfSerie")),
                    .ufCtps = ConvStr(rsDoc("CartProfUF"))
                }

            End If

            If rgRic Then

                x.evtAdmissao.trabalhador.documentos.RIC = New S2200.TRic With {
                    .nrRic = ConvStr(rsDoc("RicNr")),
                    .orgaoEmissor = ConvStr(rsDoc("RicOrgaoEmissor"))
                }

                ' TemData decides whether the stored expedition date counts as set; when it does
                ' not, dtExpedSpecified stays false and the element is omitted. RG, RNE and OC
                ' below follow the same pattern.
                If DataHora.TemData(CDate(rsDoc("RicDtExpedicao"))) Then
                    x.evtAdmissao.trabalhador.documentos.RIC.dtExped = CDate(rsDoc("RicDtExpedicao"))
                    x.evtAdmissao.trabalhador.documentos.RIC.dtExpedSpecified = True
                End If

            End If

            If rgRg Then

                x.evtAdmissao.trabalhador.documentos.RG = New S2200.TRg With {
                    .nrRg = ConvStr(rsDoc("RG")),
                    .orgaoEmissor = ConvStr(rsDoc("RGOrgaoExpedidor"))
                }

                If DataHora.TemData(CDate(rsDoc("RGEmissao"))) Then
                    x.evtAdmissao.trabalhador.documentos.RG.dtExped = CDate(rsDoc("RGEmissao"))
                    x.evtAdmissao.trabalhador.documentos.RG.dtExpedSpecified = True
                End If
            End If

            If rgRne Then

                x.evtAdmissao.trabalhador.documentos.RNE = New S2200.TRne With {
                    .nrRne = ConvStr(rsDoc("RneNr")),
                    .orgaoEmissor = ConvStr(rsDoc("RneOrgaoEmissor"))
                }

                If DataHora.TemData(CDate(rsDoc("RneDtExpedicao"))) Then
                    x.evtAdmissao.trabalhador.documentos.RNE.dtExped = CDate(rsDoc("RneDtExpedicao"))
                    x.evtAdmissao.trabalhador.documentos.RNE.dtExpedSpecified = True
                End If

            End If

            ' OC is the only document with two optional dates, each checked and flagged on its
            ' own, so either may be sent without the other.
            If rgOc Then

                x.evtAdmissao.trabalhador.documentos.OC = New S2200.TOc With {
                    .nrOc = ConvStr(rsDoc("OcNr")),
                    .orgaoEmissor = ConvStr(rsDoc("OcOrgaoEmissor"))
                }

                If DataHora.TemData(CDate(rsDoc("OcDtExpedicao"))) Then
                    x.evtAdmissao.trabalhador.documentos.OC.dtExped = CDate(rsDoc("OcDtExpedicao"))
                    x.evtAdmissao.trabalhador.documentos.OC.dtExpedSpecified = True
                End If

                If DataHora.TemData(CDate(rsDoc("OcDtValidade"))) Then
                    x.evtAdmissao.trabalhador.documentos.OC.dtValid = CDate(rsDoc("OcDtValidade"))
                    x.evtAdmissao.trabalhador.documentos.OC.dtValidSpecified = True
                End If

            End If

            ' Unlike the other documents, the CNH validity is assigned without a TemData check, so
            ' whatever date CNHVencimento holds is sent.
            If rgCnh Then

                x.evtAdmissao.trabalhador.documentos.CNH = New S2200.TCnh With {
                     .nrRegCnh = ConvStr(rsDoc("CNHNumero")),
                     .ufCnh = ConvStr(rsDoc("CNHUF")),
                     .dtValid = CDate(rsDoc("CNHVencimento")),
                     .categoriaCnh = ConvStr(rsDoc("CNHCategoria"))}

            End If

            ' Whenever the Enderecos row exists, the address is sent as a Brazilian address,
            ' whatever the nationality.
            If Not rsEndFunc.EOF Then

                ' endereco wraps a single Item; only the Brazilian address type is ever assigned
                ' in this builder.
                x.evtAdmissao.trabalhador.endereco = New S2200.eSocialEvtAdmissaoTrabalhadorEndereco

                Dim n As New S2200.TEnderecoBrasil

                x.evtAdmissao.trabalhador.endereco.Item = n

                n.tpLograd = ConvStr(rsEndFunc("TipoLogradouro"))
                n.dscLograd = ConvStr(rsEndFunc("Logradouro"))
                ' The street number comes from PosicaoDeterminante through NumeroLogradouro rather
                ' than from a dedicated number column; the other fields go through ConvStr.
                n.nrLograd = FuncHelper.NumeroLogradouro(CStr(rsEndFunc("PosicaoDeterminante")))
                n.complemento = ConvStr(rsEndFunc("Complemento"))
                n.bairro = ConvStr(rsEndFunc("Bairro"))
                n.cep = ConvStr(rsEndFunc("CEP"))
                n.codMunic = ConvStr(rsEndFunc("CodMunicipio"))
                n.uf = ConvStr(rsEndFunc("UF"))

            End If

            ' Class 6 is sent without an arrival date; every other class reads
            ' EstrangeiroDtChegada.
            If Not FuncHelper.PaisBrasil(x.evtAdmissao.trabalhador.nascimento.paisNac) Then

                ' The test uses paisNac, which always comes from Nacionalidade, so a worker whose
                ' foreign origin is filled but whose nationality maps to Brazil gets no
                ' trabEstrangeiro block. The classification is narrowed with CSByte before the
                ' class-6 check reads it back.
                x.evtAdmissao.trabalhador.trabEstrangeiro = New S2200.TTrabEstrang With {
                    .classTrabEstrang = CSByte(rsDoc("EstrangeiroClassif"))}

                If x.evtAdmissao.trabalhador.trabEstrangeiro.classTrabEstrang <> 6 Then

                    x.evtAdmissao.trabalhador.trabEstrangeiro.dtChegada = CDate(rsDoc("EstrangeiroDtChegada"))
                    x.evtAdmissao.trabalhador.trabEstrangeiro.dtChegadaSpecified = True

                End If

                ' casadoBr and filhosBr are always sent for a foreign worker, read as Booleans
                ' from the documents row.
                x.evtAdmissao.trabalhador.trabEstrangeiro.casadoBr = ConvBool(CBool(rsDoc("EstrangeiroCasadoNoBrasil")))
                x.evtAdmissao.trabalhador.trabEstrangeiro.filhosBr = ConvBool(CBool(rsDoc("EstrangeiroFilhosNoBrasil")))

            End If

            ' Only one deficiency code is stored, so the flags come from a single value. Code 1 is
            ' physical, 2 hearing and 3 visual. Code 4 sets both mental and intellectual, and 6
            ' sets reabReadap. Any other positive code sends every flag false, with infoCota still
            ' "S".
            Dim deficiencia = CShort(rsDoc("Deficiencia"))
            If deficiencia > 0 Then

                x.evtAdmissao.trabalhador.infoDeficiencia = New S2200.eSocialEvtAdmissaoTrabalhadorInfoDeficiencia With {
                    .defFisica = ConvBool(deficiencia = 1),
                    .defVisual = ConvBool(deficiencia = 3),
                    .defAuditiva = ConvBool(deficiencia = 2),
                    .defMental = ConvBool(deficiencia = 4),
                    .defIntelectual = ConvBool(deficiencia = 4),
                    .reabReadap = ConvBool(deficiencia = 6),
                    .infoCota = "S"}

            End If

            ' The list is created only when rows exist, so a worker without dependants omits the
            ' element. Its capacity is the record count.
            If Not rsDep.EOF Then
                x.evtAdmissao.trabalhador.dependente = New List(Of S2200.TDependente)(rsDep.RecordCount)
            End If

            ' The cursor moves at the end of each pass, so each row yields exactly one dependant;
            ' when the list was not created the loop does not run either, because it tests the
            ' same EOF.
            Do While Not rsDep.EOF

                ' cpfDep is derived by CpfDependente from the identification type and value; here
                ' the value passes through ConvStr, while the S-2205 and S-2300 builders pass it
                ' through CStr.
                Dim dependente As New S2200.TDependente With {
                    .tpDep = FuncHelper.ConvTipoDependente(CByte(rsDep("Tipo"))),
                    .nmDep = ConvStr(rsDep("Nome")),
                    .dtNascto = CDate(rsDep("Nascimento")),
                    .cpfDep = FuncHelper.CpfDependente(CByte(rsDep("TipoIdent")), ConvStr(rsDep("Identificacao"))),
                    .depIRRF = ConvBool(CBool(rsDep("DependIRRF"))),
                    .depSF = ConvBool(CBool(rsDep("DependSalFam"))),
                    .incTrab = ConvBool(CBool(rsDep("IncapTrabalho")))}

                x.evtAdmissao.trabalhador.dependente.Add(dependente)

                rsDep.MoveNext()

            Loop

            ' Contact data comes from FuncionarioEndereco, not Enderecos. The contato element is
            ' omitted when phone, mobile and e-mail are all empty.
            Dim hasFone = Not String.IsNullOrEmpty(CStr(rsEnd("Telefone")))
            Dim hasCelular = Not String.IsNullOrEmpty(CStr(rsEnd("Celular")))
            Dim hasEmail = Not String.IsNullOrEmpty(CStr(rsEnd("EMail")))

            If hasFone Or hasCelular Or hasEmail Then

                x.evtAdmissao.trabalhador.contato = New S2200.TContato

                ' Telefone joins the area-code column with the number; an area code is read only
                ' when its number is present, so one stored without a number is never sent.
                If hasFone Then x.evtAdmissao.trabalhador.contato.fonePrinc = Telefone(CStr(rsEnd("DddTelefone")), CStr(rsEnd("Telefone")))
                If hasCelular Then x.evtAdmissao.trabalhador.contato.foneAlternat = Telefone(CStr(rsEnd("DddCelular")), CStr(rsEnd("Celular")))
                If hasEmail Then x.evtAdmissao.trabalhador.contato.emailPrinc = ConvStr(rsEnd("EMail"))

            End If


            ' The labour and social-security regimes are fixed at 1. nrRecInfPrelim is filled only
            ' when the receipt came from S-2190.
            x.evtAdmissao.vinculo = New S2200.eSocialEvtAdmissaoVinculo With {
                .matricula = FuncHelper.MatriculaTrabalhador(func),
                .tpRegTrab = 1,
                .tpRegPrev = 1,
                .nrRecInfPrelim = nrReciboAdmPrelim,
                .cadIni = ConvBool(admPrelimAntesInicio)
            }

            ' infoRegimeTrab carries its content in Item, which receives infoCeletista below;
            ' dtBase, FGTS and trabTemporario are set on infoCeletista after that assignment.
            x.evtAdmissao.vinculo.infoRegimeTrab = New S2200.eSocialEvtAdmissaoVinculoInfoRegimeTrab

            ' dtAdm keeps the recorded admission date even when a later transfer date set the
            ' period above. indAdmissao is fixed at 1.
            Dim infoCeletista As New S2200.eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletista With {
                    .dtAdm = CDate(func("Admissao")),
                    .tpAdmissao = tpEnvioAdmissionais,
                    .indAdmissao = 1,
                    .tpRegJor = CSByte(func("RegimeJornada")),
                    .natAtividade = FuncHelper.ConvNaturezaAtividade(CStr(func("Vinculo"))),
                    .cnpjSindCategProf = nrCnpjSind
                }

            x.evtAdmissao.vinculo.infoRegimeTrab.Item = infoCeletista

            ' Month 0 omits dtBase.
            If mesDissidio > 0 Then
                ' dtBase takes the month number returned by ObterInfoSind, for example 5 for a May
                ' base date.
                infoCeletista.dtBase = mesDissidio
                infoCeletista.dtBaseSpecified = True
            End If

            ' opcFGTS is 1 when the worker opted and 2 otherwise; the option date goes only with
            ' 1.
            Dim opcaoFgts = CBool(func("OpcaoFGTS"))

            ' For example, a worker without the option sends opcFGTS 2 and no date, and DataOpcao
            ' is not read at all.
            infoCeletista.FGTS = New S2200.TFgts With {
                .opcFGTS = CSByte(If(opcaoFgts, 1, 2))
            }

            If opcaoFgts Then
                infoCeletista.FGTS.dtOpcFGTS = CDate(func("DataOpcao"))
                infoCeletista.FGTS.dtOpcFGTSSpecified = True
            End If

            ' Category 106 adds the temporary-work group, with the company's own inscription as
            ' the service taker. Legal hypothesis 1 adds a single substituted worker's CPF.
            If CShort(func("CategTrabalhadorEsocial")) = 106 Then

                ' Legal hypothesis, justification and inclusion type come from Funcionarios
                ' through FieldVal, and the service taker uses the company inscription type
                ' narrowed with CSByte.
                infoCeletista.trabTemporario = New S2200.eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporario With {
                    .hipLeg = CSByte(func.FieldVal("TrabTempHipLegal")),
                    .justContr = CStr(func.FieldVal("TrabTempJustContr")),
                    .tpInclContr = CSByte(func.FieldVal("TrabTempTpInclContr")),
                    .ideTomadorServ = New S2200.eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporarioIdeTomadorServ With {
                        .tpInsc = CSByte(rsEmp("TpInscEmpr")), .nrInsc = FiltrarNumeros(CStr(rsEmp("NrInscEmpr")))}
                }

                ' The substituted-worker list is created only for hypothesis 1 and always holds
                ' exactly one entry, taken from TrabTempCpfTrabSubst.
                If infoCeletista.trabTemporario.hipLeg = 1 Then

                    infoCeletista.trabTemporario.ideTrabSubstituido = New List(Of S2200.eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporarioIdeTrabSubstituido)

                    Dim n As New S2200.eSocialEvtAdmissaoVinculoInfoRegimeTrabInfoCeletistaTrabTemporarioIdeTrabSubstituido With {
                            .cpfTrabSubst = ConvStr(func("TrabTempCpfTrabSubst"))}

                    infoCeletista.trabTemporario.ideTrabSubstituido.Add(n)

                End If

            End If

            ' The position code goes through Integer, so it is sent without leading zeros.
            x.evtAdmissao.vinculo.infoContrato = New S2200.eSocialEvtAdmissaoVinculoInfoContrato With {
                .codCargo = CInt(func("CodCargo")).ToString,
                .codCateg = FuncHelper.CodCategArquivo(func("CategTrabalhadorEsocial")),
                .remuneracao = New S2200.TRemun With {
                    .vrSalFx = ConvDec(salario, 2),
                    .undSalFixo = FuncHelper.UnidadeSalarioFixo(CShort(func("TipoSalario")))
                }
            }

            ' Only contract type 2 carries the end date (when set) and clauAssec, which is always
            ' false here.
            With x.evtAdmissao.vinculo.infoContrato
                .duracao = New S2200.eSocialEvtAdmissaoVinculoInfoContratoDuracao
                Dim tpContrat As SByte
                Dim dtTerm As Date
                ' DuracaoContratoTrab supplies the contract type and end date; Nothing is passed
                ' as the last argument here, while the contract change passes its event date.
                FuncHelper.DuracaoContratoTrab(func, tpContrat, dtTerm, Nothing)

                .duracao.tpContr = tpContrat
                ' Example: a type-2 contract with no stored end date still sends tpContr 2 and
                ' clauAssec, only without dtTerm; any other type sends just tpContr.
                If tpContrat = 2 Then
                    If DataHora.TemData(dtTerm) Then
                        .duracao.dtTerm = dtTerm
                        .duracao.dtTermSpecified = True
                    End If
                    .duracao.clauAssec = ConvBool(False)
                End If
            End With

            ' Categories 104 and 106 send the company's address as localTrabDom. If that address
            ' row is missing, localTrabalho stays empty. Other categories send the establishment's
            ' inscription with only its digits kept.
            With x.evtAdmissao.vinculo.infoContrato
                .localTrabalho = New S2200.eSocialEvtAdmissaoVinculoInfoContratoLocalTrabalho
                Select Case CShort(func("CategTrabalhadorEsocial"))
                    Case 104, 106
                        ' The company's own address is used as the domestic work place, looked up
                        ' through the EnderecoID read into rsEmp.
                        Dim rsLocTrab = MyApp.db.ExecuteDataSet($"SELECT * FROM Enderecos WHERE EnderecoID = {rsEmp("EnderecoID")}", True, Nothing)
                        If Not rsLocTrab.EOF Then

                            .localTrabalho.localTrabDom = New S2200.TEnderecoBrasil
                            .localTrabalho.localTrabDom.tpLograd = ConvStr(rsLocTrab("TipoLogradouro"))
                            .localTrabalho.localTrabDom.dscLograd = ConvStr(rsLocTrab("Logradouro"))
                            .localTrabalho.localTrabDom.nrLograd = FuncHelper.NumeroLogradouro(CStr(rsLocTrab("PosicaoDeterminante")))
                            .localTrabalho.localTrabDom.complemento = ConvStr(rsLocTrab("Complemento"))
                            .localTrabalho.localTrabDom.bairro = ConvStr(rsLocTrab("Bairro"))
                            .localTrabalho.localTrabDom.cep = ConvStr(rsLocTrab("CEP"))
                            .localTrabalho.localTrabDom.codMunic = ConvStr(rsLocTrab("CodMunicipio"))
                            .localTrabalho.localTrabDom.uf = ConvStr(rsLocTrab("UF"))
                        End If
                    Case Else
                        .localTrabalho.localTrabGeral = New S2200.TLocalTrab
                        .localTrabalho.localTrabGeral.tpInsc = CSByte(rsEmp("TpInscEstab"))
                        .localTrabalho.localTrabGeral.nrInsc = FiltrarNumeros(CStr(rsEmp("NrInscEstab")))
                End Select
            End With

            ' Schedule details are sent only for tpRegJor 1 and only when the Horarios row exists;
            ' otherwise horContratual is omitted.
            If infoCeletista.tpRegJor = 1 Then

                ' The schedule is found through the Horario code on the employee row; the
                ' composition query below uses the same code as CodHorarioPai.
                Dim rsHor = MyApp.db.ExecuteDataSet($"SELECT * FROM Horarios WHERE CodHorario = {func("Horario")}", True, Nothing)
                If Not rsHor.EOF Then

                    x.evtAdmissao.vinculo.infoContrato.horContratual = New S2200.eSocialEvtAdmissaoVinculoInfoContratoHorContratual

                    ' A weekly hour count of zero leaves qtdHrsSemSpecified false, so the element
                    ' is omitted; a positive value goes through ConvDec with 2 decimal places.
                    If CDec(func("HorasSemana")) > 0 Then
                        x.evtAdmissao.vinculo.infoContrato.horContratual.qtdHrsSem = ConvDec(CDec(func("HorasSemana")), 2)
                        x.evtAdmissao.vinculo.infoContrato.horContratual.qtdHrsSemSpecified = True
                    End If

                    'tipoJornada
                    '1 - Jornada fixa de trabalho
                    '2 - 12 X 36 (Jornada 12 X 36)
                    '3 - Jornada móvel e variável (Jornada móvel e variável Ex.: Banco de Horas,
                    'Regime de Compensação. Correlação Legal: CLT, art. 58, § 2º; Lei 605/1949, art. 6º)
                    '4 - Turnos Ininterruptos de Revezamento (Jornadas com Revezamento em Turnos.
                    'Correlação Legal: Escalas de Revezamento de Acordo com a Previsão do Instrumento Coletivo de Trabalho)
                    '9 - Outros (Correlação Legal: Demais tipos de Jornadas)

                    Dim tpJornada = CSByte(rsHor("TipoJornada"))

                    ' Stored journey types 4, 5 and 6 are sent as 1. Every other code passes
                    ' unchanged, so 9 still gets the description and no day list.
                    Select Case tpJornada
                        Case 4, 5, 6 : tpJornada = 1
                    End Select

                    x.evtAdmissao.vinculo.infoContrato.horContratual.tpJornada = tpJornada
                    If tpJornada = 9 Then
                        x.evtAdmissao.vinculo.infoContrato.horContratual.dscTpJorn = ConvStr(rsHor("DescComposicao"))
                    End If

                    ' tmpParc is always set when the schedule block exists, narrowed from
                    ' TrabalhoParcial with CSByte.
                    x.evtAdmissao.vinculo.infoContrato.horContratual.tmpParc = CSByte(func("TrabalhoParcial"))


                    If tpJornada <> 9 Then

                        Dim sql2 As String

                        ' Composition type 2 reports each distinct day schedule once, with day 8
                        ' instead of the row's NrDia. Other types report every composition row
                        ' with its own NrDia. Rows with CodHorarioDia 0 are never sent.
                        If CInt(rsHor("TipoComposicao")) = 2 Then
                            ' For example, rows (NrDia 1, day code 10), (2, 10) and (3, 12) give
                            ' two entries under type 2, day 8 with 10 and day 8 with 12; under any
                            ' other type the same rows give three entries with days 1, 2 and 3.
                            sql2 = $"SELECT DISTINCT 8 AS NrDia, CodHorarioDia FROM HorariosComposicao" &
                                   $" WHERE CodHorarioPai = {func("Horario")}" &
                                   $" AND CodHorarioDia > 0"
                        Else
                            sql2 = $"SELECT * FROM HorariosComposicao" &
                                   $" WHERE CodHorarioPai = {func("Horario")}" &
                                   $" AND CodHorarioDia > 0"
                        End If

                        Dim rsComp As IRecordset = MyApp.db.ExecuteDataSet(sql2, True, Nothing)

                        ' The list is created before the loop, so a composition with no qualifying
                        ' rows leaves horario as an empty list rather than Nothing.
                        x.evtAdmissao.vinculo.infoContrato.horContratual.horario = New List(Of S2200.THorario)

                        Do While Not rsComp.EOF

                            ' codHorContrat goes through Integer, so a stored day code is sent
                            ' without leading zeros, like codCargo.
                            Dim y As New S2200.THorario With {
                                .dia = CSByte(rsComp("NrDia")),
                                .codHorContrat = CInt(rsComp("CodHorarioDia")).ToString
                            }

                            x.evtAdmissao.vinculo.infoContrato.horContratual.horario.Add(y)

                            rsComp.MoveNext()

                        Loop

                    End If

                End If

            End If

            ' Union membership reuses the union CNPJ returned by ObterInfoSind.
            If CBool(func("Sindicalizado")) Then

                x.evtAdmissao.vinculo.infoContrato.filiacaoSindical = New List(Of S2200.eSocialEvtAdmissaoVinculoInfoContratoFiliacaoSindical)

                ' Only one membership entry is ever added, carrying the CNPJ from ObterInfoSind.
                Dim y As New S2200.eSocialEvtAdmissaoVinculoInfoContratoFiliacaoSindical With {
                    .cnpjSindTrab = nrCnpjSind}

                x.evtAdmissao.vinculo.infoContrato.filiacaoSindical.Add(y)

            End If

            ' Admission types 2, 3 and 4 carry the succession group built from the
            ' ConvTipoAdmissao outputs. The previous registration is left out for initial loads.
            Select Case tpEnvioAdmissionais

                ' For example, ConvTipoAdmissao returning 3 builds the group with the previous
                ' inscription and transfer date, while returning 1 or 5 sends no sucessaoVinc at
                ' all.
                Case 2, 3, 4

                    x.evtAdmissao.vinculo.sucessaoVinc = New S2200.eSocialEvtAdmissaoVinculoSucessaoVinc With {
                        .tpInscAnt = tpInscAnt,
                        .cnpjEmpregAnt = cnpjEmpregAnt}

                    If Not admPrelimAntesInicio Then
                        x.evtAdmissao.vinculo.sucessaoVinc.matricAnt = matricAnt
                    End If

                    x.evtAdmissao.vinculo.sucessaoVinc.dtTransf = dtTransf

            End Select

            ' Leave and vacation are checked against the later of the transfer date and the start
            ' of non-periodic events. A leave (Atividade 2) is sent when it began before that date
            ' and either has no end or ends on or after it. Otherwise the vacation in progress on
            ' that date is sent with code 15. Anything not open on that date jumps past the
            ' afastamento block.
            Dim dtIni As Date = If(dtTransf > mGuia.Empregador.DtInicioEsocialNaoPeriodicos, dtTransf, mGuia.Empregador.DtInicioEsocialNaoPeriodicos)

            ' Both are set only on the paths that reach the afastamento block; every other path
            ' jumps to skipAfastMsoft, so neither is read while unset.
            Dim dtIniAfastLancamento As Date
            Dim codMotAfast As String

            ' An employee on leave is checked only against the leave dates; vacation records are
            ' queried only for employees not on leave.
            If CInt(func("Atividade")) = Atividade.Afastado Then

                If CDate(func("AfastamentoInicio")) < dtIni AndAlso
                   (Not DataHora.TemData(CDate(func("AfastamentoFim"))) OrElse CDate(func("AfastamentoFim")) >= dtIni) Then

                    ' The start sent is the leave's own start, not dtIni, so a leave begun months
                    ' before the start of non-periodic events reports its original date.
                    dtIniAfastLancamento = CDate(func("AfastamentoInicio"))
                    codMotAfast = ConvStr(func("CodMotAfast"))

                Else
                    GoTo skipAfastMsoft
                End If

            Else

                ' Only the last-vacation-period columns are read, from the current row of the
                ' employee's FuncionarioFerias query.
                Dim rsFer = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioFerias WHERE FuncionarioID = {func("FuncionarioID")}", True, Nothing)

                'cadastro da época que ferias tinha 2 datas de início
                If CDate(rsFer("UltPerFerIni")) < dtIni AndAlso Not CDate(rsFer("UltPerFerFim")) < dtIni Then

                    ' The test on the end date reads "not before dtIni", so a vacation ending
                    ' exactly on dtIni still counts as in progress and its start date is sent.
                    dtIniAfastLancamento = CDate(rsFer("UltPerFerIni"))
                    codMotAfast = "15"

                Else
                    GoTo skipAfastMsoft
                End If
            End If

            ' Both branches that reach this point have set codMotAfast. The date check keeps an
            ' empty start date from producing the group.
            If DataHora.TemData(dtIniAfastLancamento) Then

                x.evtAdmissao.vinculo.afastamento = New S2200.eSocialEvtAdmissaoVinculoAfastamento With {
                    .dtIniAfast = dtIniAfastLancamento,
                    .codMotAfast = codMotAfast}

            End If

' Both GoTo statements above land here, skipping only the afastamento block; the desligamento test
' below is evaluated for every employee.
skipAfastMsoft:

            ' Applies only to TipoAdmissao 5 in an initial load. Without a reintegration date, an
            ' empty desligamento is sent. With a reintegration after the start date and a
            ' termination before it, the termination date is added when there is one. Any other
            ' combination sends no desligamento.
            If Val(CStr(func("TipoAdmissao"))) = 5 And admPrelimAntesInicio Then

                ' Both dates are read only inside this branch, so employees of other admission
                ' types or outside an initial load never touch these columns.
                Dim dtReint = CDate(func("DtReintegracao"))
                Dim dtDeslig = CDate(func("DataRescisao"))

                'Cadastro não possui data do retorno quando foi dado upload
                If Not DataHora.TemData(dtReint) Then

                    ' With no reintegration date recorded, the element is created with no
                    ' termination date in it.
                    x.evtAdmissao.vinculo.desligamento = New S2200.eSocialEvtAdmissaoVinculoDesligamento

                    'Apagou o desligamento e reintegrou (acho que por engano) antes do início monitor em prod
                    'Rescisão está pendencia ainda, mas não houve reintegração após o início
                ElseIf dtReint > mGuia.Empregador.DtInicioEsocialNaoPeriodicos And
                dtDeslig < mGuia.Empregador.DtInicioEsocialNaoPeriodicos Then

                    x.evtAdmissao.vinculo.desligamento = New S2200.eSocialEvtAdmissaoVinculoDesligamento

                    ' dtDeslig has no Specified flag here; it is assigned only when TemData
                    ' confirms the termination date.
                    If DataHora.TemData(dtDeslig) Then x.evtAdmissao.vinculo.desligamento.dtDeslig = dtDeslig

                End If

            End If

            ' The event is queued with the DbEvento created for this item, and True is returned
            ' once the tree is complete; no step in this method returns False.
            mGuia.GerenciadorLote.AdicionarEvento(x, mGuia.DbEvento)

            Return True

        End Function

        ''' <summary>
        ''' Personal-data change. Period and dtAlteracao both come from Opções.DtAlteracao, indRetif
        ''' is fixed at 1 and no receipt is sent. The worker mapping matches GerarRegistro2200.
        ''' </summary>
        Private Function GerarRegistro2205(item As ItemFiltro, func As IRecordset) As Boolean

            ' The same document, address and dependant queries as the admission are repeated; no
            ' company, salary or union data is read, because this event carries none of them.
            Dim funcId = CInt(func("FuncionarioID"))

            Dim rsDoc = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {funcId}", True, Nothing)
            Dim rsEnd = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioEndereco WHERE FuncionarioID = {funcId}", True, Nothing)
            Dim rsEndFunc = MyApp.db.ExecuteDataSet($"SELECT * FROM Enderecos WHERE EnderecoID = {rsEnd("EnderecoID")}", True, Nothing)
            Dim rsDep = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDependentes WHERE FuncionarioID = {funcId}", True, Nothing)

            ' No rectification text is passed to DescRegistro, and the event must exist before the
            ' tree because its Id comes from mGuia.DbEvento.IdEvento.
            mGuia.CriarDbEvento(item.IdRegistroWelralix,
                                FuncHelper.DescRegistro(func, True, Nothing),
                                ConvDtPeriodo(Opções.DtAlteracao),
                                Nothing, 0)

            ' The CPF sits in ideTrabalhador as the worker's key, while the changed data sits
            ' under alteracao.dadosTrabalhador with the same identity mapping as the admission.
            Dim x As New S2205.eSocial With {
                .evtAltCadastral = New S2205.eSocialEvtAltCadastral With {
                    .Id = mGuia.DbEvento.IdEvento,
                    .ideEvento = New S2205.TIdeEveTrab With {
                        .indRetif = 1,
                        .tpAmb = IdeEvento.Ambiente,
                        .procEmi = IdeEvento.ProcessoEmissao,
                        .verProc = IdeEvento.VersaoAplicativoEmissor
                    },
                    .ideEmpregador = New S2205.TEmpregador With {
                        .tpInsc = mGuia.Empregador.TipoInscricaoArquivo,
                        .nrInsc = mGuia.Empregador.NrInscricaoArquivo
                    },
                    .ideTrabalhador = New S2205.eSocialEvtAltCadastralIdeTrabalhador With {
                        .cpfTrab = ConvStr(rsDoc("CPF"))
                    },
                    .alteracao = New S2205.eSocialEvtAltCadastralAlteracao With {
                        .dtAlteracao = Opções.DtAlteracao,
                        .dadosTrabalhador = New S2205.eSocialEvtAltCadastralAlteracaoDadosTrabalhador With {
                            .nisTrab = FuncHelper.NisTrabalhador(func, rsDoc),
                            .nmTrab = ConvStr(func("Nome")),
                            .sexo = ConvSexo(CByte(func("Sexo"))),
                            .racaCor = ConvRacaCor(CStr(func.FieldVal("Raca"))),
                            .grauInstr = ConvGrauInstrucao(CByte(func.FieldVal("Instrucao")))
                        }
                    }
                }
            }

            ' Unlike the admission, there is no indPriEmpr here, so TipoAdmissao is never read in
            ' this event.
            If CByte(func("EstCivil")) > 0 Then
                x.evtAltCadastral.alteracao.dadosTrabalhador.estCiv = ConvEstadoCivil(CByte(func.FieldVal("EstCivil")))
                x.evtAltCadastral.alteracao.dadosTrabalhador.estCivSpecified = True
            End If

            x.evtAltCadastral.alteracao.dadosTrabalhador.nascimento = New S2205.eSocialEvtAltCadastralAlteracaoDadosTrabalhadorNascimento With {
                .dtNascto = CDate(func("Nascimento"))
            }

            Dim nacionalidade As String

            ' Birth country and nationality are resolved as in the admission: origin from the
            ' documents first, else nationality, with codMunic only when the birth country is
            ' Brazil.
            If Not String.IsNullOrEmpty(CStr(rsDoc("EstrangeiroPaisOrigem"))) Then
                nacionalidade = MyApp.ListasFixas.RetornarPaisEsocial(CStr(rsDoc("EstrangeiroPaisOrigem")))
            Else
                nacionalidade = MyApp.ListasFixas.RetornarPaisEsocial(CStr(func("Nacionalidade")))
            End If

            If FuncHelper.PaisBrasil(nacionalidade) Then
                x.evtAltCadastral.alteracao.dadosTrabalhador.nascimento.codMunic = ConvStr(rsDoc("CodMunicipioNascimento"))
            End If

            If Not String.IsNullOrEmpty(CStr(rsDoc("UFNaturalidade"))) Then x.evtAltCadastral.alteracao.dadosTrabalhador.nascimento.uf = ConvStr(rsDoc("UFNaturalidade"))

            x.evtAltCadastral.alteracao.dadosTrabalhador.nascimento.paisNascto = nacionalidade
            x.evtAltCadastral.alteracao.dadosTrabalhador.nascimento.paisNac = MyApp.ListasFixas.RetornarPaisEsocial(CStr(func("Nacionalidade")))

            If Not String.IsNullOrEmpty(CStr(rsDoc("NomeMae"))) Then x.evtAltCadastral.alteracao.dadosTrabalhador.nascimento.nmMae = ConvStr(rsDoc("NomeMae"))
            If Not String.IsNullOrEmpty(CStr(rsDoc("NomePai"))) Then x.evtAltCadastral.alteracao.dadosTrabalhador.nascimento.nmPai = ConvStr(rsDoc("NomePai"))

            Dim rgCtps = (Val(rsDoc("CartProf")) > 0)
            Dim rgRic = (Val(rsDoc("RicNr")) > 0)
            Dim rgRg = (Val(rsDoc("RG")) > 0)
            Dim rgRne = (Val(rsDoc("RneNr")) > 0)
            Dim rgOc = (Val(rsDoc("OcNr")) > 0)
            Dim rgCnh = (Val(rsDoc("CNHNumero")) > 0)

            If rgCtps Or rgRic Or rgRg Or rgRne Or rgOc Or rgCnh Then

                x.evtAltCadastral.alteracao.dadosTrabalhador.documentos = New S2205.eSocialEvtAltCadastralAlteracaoDadosTrabalhadorDocumentos
            End If

            If rgCtps Then

                x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.CTPS = New S2205.TCtps With {
                    .nrCtps = ConvStr(rsDoc("CartProf")),
                    .serieCtps = ConvStr(rsDoc("CartProfSerie")),
                    .ufCtps = ConvStr(rsDoc("CartProfUF"))
                }

            End If

            If rgRic Then

                x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.RIC = New S2205.TRic With {
                    .nrRic = ConvStr(rsDoc("RicNr")),
                    .orgaoEmissor = ConvStr(rsDoc("RicOrgaoEmissor"))
                }

                If DataHora.TemData(CDate(rsDoc("RicDtExpedicao"))) Then
                    x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.RIC.dtExped = CDate(rsDoc("RicDtExpedicao"))
                    x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.RIC.dtExpedSpecified = True
                End If

            End If

            If rgRg Then

                x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.RG = New S2205.TRg With {
                    .nrRg = ConvStr(rsDoc("RG")),
                    .orgaoEmissor = ConvStr(rsDoc("RGOrgaoExpedidor"))
                }

                If DataHora.TemData(CDate(rsDoc("RGEmissao"))) Then
                    x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.RG.dtExped = CDate(rsDoc("RGEmissao"))
                    x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.RG.dtExpedSpecified = True
                End If
            End If

            If rgRne Then

                x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.RNE = New S2205.TRne With {
                    .nrRne = ConvStr(rsDoc("RneNr")),
                    .orgaoEmissor = ConvStr(rsDoc("RneOrgaoEmissor"))
                }

                If DataHora.TemData(CDate(rsDoc("RneDtExpedicao"))) Then
                    x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.RNE.dtExped = CDate(rsDoc("RneDtExpedicao"))
                    x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.RNE.dtExpedSpecified = True
                End If

            End If

            If rgOc Then

                x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.OC = New S2205.TOc With {
                    .nrOc = ConvStr(rsDoc("OcNr")),
                    .orgaoEmissor = ConvStr(rsDoc("OcOrgaoEmissor"))
                }

                If DataHora.TemData(CDate(rsDoc("OcDtExpedicao"))) Then
                    x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.OC.dtExped = CDate(rsDoc("OcDtExpedicao"))
                    x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.OC.dtExpedSpecified = True
                End If

                If DataHora.TemData(CDate(rsDoc("OcDtValidade"))) Then
                    x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.OC.dtValid = CDate(rsDoc("OcDtValidade"))
                    x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.OC.dtValidSpecified = True
                End If

            End If

            If rgCnh Then

                x.evtAltCadastral.alteracao.dadosTrabalhador.documentos.CNH = New S2205.TCnh With {
                     .nrRegCnh = ConvStr(rsDoc("CNHNumero")),
                     .ufCnh = ConvStr(rsDoc("CNHUF")),
                     .dtValid = CDate(rsDoc("CNHVencimento")),
                     .categoriaCnh = ConvStr(rsDoc("CNHCategoria"))}

            End If


            ' Every address column goes through ConvStr, so empty complement or district values
            ' are assigned as they come, unlike the S-2300 builder.
            If Not rsEndFunc.EOF Then

                x.evtAltCadastral.alteracao.dadosTrabalhador.endereco = New S2205.eSocialEvtAltCadastralAlteracaoDadosTrabalhadorEndereco

                Dim n As New S2205.TEnderecoBrasil

                x.evtAltCadastral.alteracao.dadosTrabalhador.endereco.Item = n
                n.tpLograd = ConvStr(rsEndFunc("TipoLogradouro"))
                n.dscLograd = ConvStr(rsEndFunc("Logradouro"))
                n.nrLograd = FuncHelper.NumeroLogradouro(CStr(rsEndFunc("PosicaoDeterminante")))
                n.complemento = ConvStr(rsEndFunc("Complemento"))
                n.bairro = ConvStr(rsEndFunc("Bairro"))
                n.cep = ConvStr(rsEndFunc("CEP"))
                n.codMunic = ConvStr(rsEndFunc("CodMunicipio"))
                n.uf = ConvStr(rsEndFunc("UF"))

            End If

            ' The foreign block keys on paisNac, like the admission, and class 6 again skips the
            ' arrival date.
            If Not FuncHelper.PaisBrasil(x.evtAltCadastral.alteracao.dadosTrabalhador.nascimento.paisNac) Then

                x.evtAltCadastral.alteracao.dadosTrabalhador.trabEstrangeiro = New S2205.TTrabEstrang With {
                    .classTrabEstrang = CSByte(rsDoc("EstrangeiroClassif"))}

                If x.evtAltCadastral.alteracao.dadosTrabalhador.trabEstrangeiro.classTrabEstrang <> 6 Then

                    x.evtAltCadastral.alteracao.dadosTrabalhador.trabEstrangeiro.dtChegada = CDate(rsDoc("EstrangeiroDtChegada"))
                    x.evtAltCadastral.alteracao.dadosTrabalhador.trabEstrangeiro.dtChegadaSpecified = True

                End If

                x.evtAltCadastral.alteracao.dadosTrabalhador.trabEstrangeiro.casadoBr = ConvBool(CBool(rsDoc("EstrangeiroCasadoNoBrasil")))
                x.evtAltCadastral.alteracao.dadosTrabalhador.trabEstrangeiro.filhosBr = ConvBool(CBool(rsDoc("EstrangeiroFilhosNoBrasil")))

            End If

            ' The deficiency mapping, including infoCota "S", matches the admission, so a change
            ' to the code table has to be made in each builder.
            Dim deficiencia = CShort(rsDoc("Deficiencia"))
            If deficiencia > 0 Then

                x.evtAltCadastral.alteracao.dadosTrabalhador.infoDeficiencia = New S2205.eSocialEvtAltCadastralAlteracaoDadosTrabalhadorInfoDeficiencia With {
                    .defFisica = ConvBool(deficiencia = 1),
                    .defVisual = ConvBool(deficiencia = 3),
                    .defAuditiva = ConvBool(deficiencia = 2),
                    .defMental = ConvBool(deficiencia = 4),
                    .defIntelectual = ConvBool(deficiencia = 4),
                    .reabReadap = ConvBool(deficiencia = 6),
                    .infoCota = "S"}

            End If

            If Not rsDep.EOF Then
                ' The list is sized from RecordCount and created only when a row exists, so a
                ' worker without dependants omits the element.
                x.evtAltCadastral.alteracao.dadosTrabalhador.dependente = New List(Of S2205.TDependente)(rsDep.RecordCount)
            End If

            Do While Not rsDep.EOF

                ' Here Identificacao passes through CStr rather than ConvStr, the only difference
                ' from the admission's dependant mapping.
                Dim dependente As New S2205.TDependente With {
                    .tpDep = FuncHelper.ConvTipoDependente(CByte(rsDep("Tipo"))),
                    .nmDep = ConvStr(rsDep("Nome")),
                    .dtNascto = CDate(rsDep("Nascimento")),
                    .cpfDep = FuncHelper.CpfDependente(CByte(rsDep("TipoIdent")), CStr(rsDep("Identificacao"))),
                    .depIRRF = ConvBool(CBool(rsDep("DependIRRF"))),
                    .depSF = ConvBool(CBool(rsDep("DependSalFam"))),
                    .incTrab = ConvBool(CBool(rsDep("IncapTrabalho")))}

                x.evtAltCadastral.alteracao.dadosTrabalhador.dependente.Add(dependente)

                rsDep.MoveNext()

            Loop

            Dim hasFone = Not String.IsNullOrEmpty(CStr(rsEnd("Telefone")))
            Dim hasCelular = Not String.IsNullOrEmpty(CStr(rsEnd("Celular")))
            Dim hasEmail = Not String.IsNullOrEmpty(CStr(rsEnd("EMail")))

            If hasFone Or hasCelular Or hasEmail Then

                x.evtAltCadastral.alteracao.dadosTrabalhador.contato = New S2205.TContato

                ' Each contact field has its own flag, so an e-mail alone creates contato holding
                ' only emailPrinc.
                If hasFone Then x.evtAltCadastral.alteracao.dadosTrabalhador.contato.fonePrinc = Telefone(CStr(rsEnd("DddTelefone")), CStr(rsEnd("Telefone")))
                If hasCelular Then x.evtAltCadastral.alteracao.dadosTrabalhador.contato.foneAlternat = Telefone(CStr(rsEnd("DddCelular")), CStr(rsEnd("Celular")))
                If hasEmail Then x.evtAltCadastral.alteracao.dadosTrabalhador.contato.emailPrinc = ConvStr(rsEnd("EMail"))

            End If

            ' The event is queued with this item's DbEvento; the method has no path that returns
            ' False.
            mGuia.GerenciadorLote.AdicionarEvento(x, mGuia.DbEvento)

            Return True

        End Function

        ''' <summary>
        ''' Contract change. Period and dtAlteracao come from the COVID salary date when one
        ''' applies, otherwise from Opções.DtAlteracao.
        ''' </summary>
        Private Function GerarRegistro2206(item As ItemFiltro, func As IRecordset) As Boolean

            ' rsDoc feeds the CPF directly and is passed to NisTrabalhador for the NIS.
            Dim funcId = CInt(func("FuncionarioID"))
            Dim rsDoc = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {funcId}", True, Nothing)

            ' The company row supplies the establishment inscription for localTrabGeral and the
            ' address id for categories 104 and 106.
            Dim rsEmp As IRecordset = MyApp.db.ExecuteDataSet("SELECT TpInscEmpr, NrInscEmpr, TpInscEstab, NrInscEstab, EnderecoID" &
                                                              $" FROM Empresas WHERE Empresa = {func("Empresa")}", True, Nothing)

            ' The salary is looked up before the COVID check and handed to CovidAlteracaoSalario;
            ' vrSalFx later sends the salario variable as it stands after that call.
            Dim salario = ObterSalario(funcId, CShort(func("TipoSalario")))

            ' These four take the result and outputs of CovidAlteracaoSalario; dtCovid, obsCovid
            ' and idHistCargosSalarios are used only when it returns True.
            Dim covidOcorreuThisAltSalarial As Boolean
            Dim dtCovid As Date
            Dim obsCovid As String = Nothing
            Dim idHistCargosSalarios As Integer

            ' When the helper reports a COVID salary change for this alteration, several things
            ' change below. Its date replaces Opções.DtAlteracao as both the event period and
            ' dtAlteracao. Its note is added as an observation, and the history row it identifies
            ' is tagged.
            covidOcorreuThisAltSalarial = FuncHelper.CovidAlteracaoSalario(funcId,
                                                                 dtCovid,
                                                                 salario,
                                                                 obsCovid,
                                                                 idHistCargosSalarios)

            Dim dtIniEsocialEvento As Date
            ' Example: with a COVID change dated in April and Opções.DtAlteracao in June, both the
            ' period and dtAlteracao use April; without a COVID change they use June.
            If covidOcorreuThisAltSalarial Then dtIniEsocialEvento = dtCovid Else dtIniEsocialEvento = Opções.DtAlteracao

            Dim nrCnpjSind As String = Nothing
            Dim mesDissidio As SByte
            ' Union data is loaded before the tree: the CNPJ goes to cnpjSindCategProf and the
            ' membership block, and the month to dtBase and to the effect date.
            FuncHelper.ObterInfoSind(CShort(func("Sindicato")), CShort(func("Empresa")), nrCnpjSind, mesDissidio)

            ' The period uses dtIniEsocialEvento, so a COVID change moves the stored period
            ' together with dtAlteracao.
            mGuia.CriarDbEvento(item.IdRegistroWelralix,
                                FuncHelper.DescRegistro(func, True, Nothing),
                                ConvDtPeriodo(dtIniEsocialEvento),
                                Nothing, 0)

            ' indRetif is fixed at 1 and no receipt is sent. ideVinculo adds the registration from
            ' MatriculaTrabalhador to the CPF and NIS, and dtAlteracao is the date chosen above.
            Dim x = New S2206.eSocial With {
                .evtAltContratual = New S2206.eSocialEvtAltContratual With {
                    .Id = mGuia.DbEvento.IdEvento,
                    .ideEvento = New S2206.TIdeEveTrab With {
                        .indRetif = 1,
                        .tpAmb = IdeEvento.Ambiente,
                        .procEmi = IdeEvento.ProcessoEmissao,
                        .verProc = IdeEvento.VersaoAplicativoEmissor
                    },
                    .ideEmpregador = New S2206.TEmpregador With {
                        .tpInsc = mGuia.Empregador.TipoInscricaoArquivo,
                        .nrInsc = mGuia.Empregador.NrInscricaoArquivo
                    },
                    .ideVinculo = New S2206.TIdeVinculoNisObrig With {
                        .cpfTrab = ConvStr(rsDoc("CPF")),
                        .nisTrab = FuncHelper.NisTrabalhador(func, rsDoc),
                        .matricula = FuncHelper.MatriculaTrabalhador(func)
                    },
                    .altContratual = New S2206.eSocialEvtAltContratualAltContratual With {
                        .dtAlteracao = dtIniEsocialEvento
                    }
                }
            }

            ' The effect date is sent only when the collective-agreement date is set. AndAlso
            ' binds tighter than OrElse, so the inner test reads as "month between 1 and 12" or
            ' "a manual effect date given". With DtEfeitoUsarTabela the date becomes the first
            ' day of the dissídio month in the competence year, so month 5 gives the first of May
            ' of that year. New Date accepts only months 1 to 12.
            Dim dtEf As Date = Opções.DtEfeito
            If DataHora.TemData(Opções.Dissidio.DtAcordoColetivo) Then
                ' Example: with DtEfeitoUsarTabela set and mesDissidio 0, the first test fails and
                ' the second fails on Not, so no dtEf is sent; with the flag cleared and a manual
                ' date set, that manual date is sent unchanged whatever the month.
                If mesDissidio >= 1 AndAlso mesDissidio <= 12 OrElse
                    Not Opções.DtEfeitoUsarTabela AndAlso DataHora.TemData(dtEf) Then
                    ' The year comes from MyApp.Competencia.Ano, not from the alteration date, so
                    ' a table-based effect date always falls in the competence year.
                    If Opções.DtEfeitoUsarTabela Then dtEf = New Date(MyApp.Competencia.Ano, mesDissidio, 1)

                    x.evtAltContratual.altContratual.dtEf = dtEf
                    x.evtAltContratual.altContratual.dtEfSpecified = True
                End If
            End If

            ' Only tpRegPrev is set in this vinculo block.
            x.evtAltContratual.altContratual.vinculo = New S2206.eSocialEvtAltContratualAltContratualVinculo With {
                .tpRegPrev = 1
            }

            x.evtAltContratual.altContratual.infoRegimeTrab = New S2206.eSocialEvtAltContratualAltContratualInfoRegimeTrab
            ' infoCeletista is created directly on the container, not through an Item property as
            ' in the admission, and the With block fills it in place.
            x.evtAltContratual.altContratual.infoRegimeTrab.infoCeletista = New S2206.eSocialEvtAltContratualAltContratualInfoRegimeTrabInfoCeletista

            With x.evtAltContratual.altContratual.infoRegimeTrab.infoCeletista
                .tpRegJor = CSByte(func("RegimeJornada"))
                .natAtividade = FuncHelper.ConvNaturezaAtividade(CStr(func("Vinculo")))
                ' A month of 0 leaves dtBase out, as in the admission.
                If mesDissidio > 0 Then
                    .dtBase = mesDissidio
                    .dtBaseSpecified = True
                End If
                .cnpjSindCategProf = nrCnpjSind
            End With

            ' Position, category and fixed salary follow the admission mapping, with vrSalFx taken
            ' from salario after the COVID helper ran.
            x.evtAltContratual.altContratual.infoContrato = New S2206.eSocialEvtAltContratualAltContratualInfoContrato With {
                .codCargo = CInt(func("CodCargo")).ToString,
                .codCateg = FuncHelper.CodCategArquivo(func("CategTrabalhadorEsocial")),
                .remuneracao = New S2206.TRemun With {
                     .vrSalFx = ConvDec(salario, 2),
                     .undSalFixo = FuncHelper.UnidadeSalarioFixo(CShort(func("TipoSalario")))}
            }

            With x.evtAltContratual.altContratual.infoContrato
                .duracao = New S2206.eSocialEvtAltContratualAltContratualInfoContratoDuracao
                Dim tpContrat As SByte
                Dim dtTerm As Date
                ' Unlike the admission, the duration is evaluated against the event date, and no
                ' clauAssec is sent.
                FuncHelper.DuracaoContratoTrab(func, tpContrat, dtTerm, dtIniEsocialEvento)

                .duracao.tpContr = tpContrat
                ' Example: a type-2 contract with a set end date sends tpContr 2 and that dtTerm;
                ' type 2 without a date, or any other type, sends only tpContr.
                If tpContrat = 2 And DataHora.TemData(dtTerm) Then
                    .duracao.dtTerm = dtTerm
                    .duracao.dtTermSpecified = True
                End If

            End With

            With x.evtAltContratual.altContratual.infoContrato
                .localTrabalho = New S2206.eSocialEvtAltContratualAltContratualInfoContratoLocalTrabalho
                ' Categories 104 and 106 take the company's own address and others the
                ' establishment inscription, as in the admission; a missing company address leaves
                ' localTrabalho with neither child.
                Select Case CShort(func("CategTrabalhadorEsocial"))
                    Case 104, 106
                        Dim rsLocTrab As IRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM Enderecos WHERE EnderecoID = {rsEmp("EnderecoID")}", True, Nothing)
                        If Not rsLocTrab.EOF Then
                            .localTrabalho.localTrabDom = New S2206.TEnderecoBrasil
                            .localTrabalho.localTrabDom.tpLograd = ConvStr(rsLocTrab("TipoLogradouro"))
                            .localTrabalho.localTrabDom.dscLograd = ConvStr(rsLocTrab("Logradouro"))
                            .localTrabalho.localTrabDom.nrLograd = FuncHelper.NumeroLogradouro(CStr(rsLocTrab("PosicaoDeterminante")))
                            .localTrabalho.localTrabDom.complemento = ConvStr(rsLocTrab("Complemento"))
                            .localTrabalho.localTrabDom.bairro = ConvStr(rsLocTrab("Bairro"))
                            .localTrabalho.localTrabDom.cep = ConvStr(rsLocTrab("CEP"))
                            .localTrabalho.localTrabDom.codMunic = ConvStr(rsLocTrab("CodMunicipio"))
                            .localTrabalho.localTrabDom.uf = ConvStr(rsLocTrab("UF"))

                        End If
                    Case Else
                        .localTrabalho.localTrabGeral = New S2206.TLocalTrab
                        .localTrabalho.localTrabGeral.tpInsc = CSByte(rsEmp("TpInscEstab"))
                        .localTrabalho.localTrabGeral.nrInsc = FiltrarNumeros(CStr(rsEmp("NrInscEstab")))
                End Select
            End With

            ' Same schedule rules as the admission: only regime 1 with an existing Horarios row.
            ' Types 4, 5 and 6 become 1, and type 9 sends the description and no days.
            If x.evtAltContratual.altContratual.infoRegimeTrab.infoCeletista.tpRegJor = 1 Then

                Dim rsHor As IRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM Horarios WHERE CodHorario = {func("Horario")}", True, Nothing)
                If Not rsHor.EOF Then

                    x.evtAltContratual.altContratual.infoContrato.horContratual = New S2206.eSocialEvtAltContratualAltContratualInfoContratoHorContratual

                    ' Zero weekly hours leave qtdHrsSemSpecified false and omit the element.
                    If CDec(func("HorasSemana")) > 0 Then
                        x.evtAltContratual.altContratual.infoContrato.horContratual.qtdHrsSem = ConvDec(CDec(func("HorasSemana")), 2)
                        x.evtAltContratual.altContratual.infoContrato.horContratual.qtdHrsSemSpecified = True
                    End If

                    'tipoJornada
                    '1 - Jornada fixa de trabalho
                    '2 - 12 X 36 (Jornada 12 X 36)
                    '3 - Jornada móvel e variável (Jornada móvel e variável Ex.: Banco de Horas,
                    'Regime de Compensação. Correlação Legal: CLT, art. 58, § 2º; Lei 605/1949, art. 6º)
                    '4 - Turnos Ininterruptos de Revezamento (Jornadas com Revezamento em Turnos.
                    'Correlação Legal: Escalas de Revezamento de Acordo com a Previsão do Instrumento Coletivo de Trabalho)
                    '9 - Outros (Correlação Legal: Demais tipos de Jornadas)

                    Dim tpJornada = CSByte(rsHor("TipoJornada"))

                    Select Case tpJornada
                        Case 4, 5, 6 : tpJornada = 1
                    End Select

                    x.evtAltContratual.altContratual.infoContrato.horContratual.tpJornada = tpJornada
                    ' Type 9 gets the description here and, through the test below, no day list.
                    If tpJornada = 9 Then x.evtAltContratual.altContratual.infoContrato.horContratual.dscTpJorn = ConvStr(rsHor("DescComposicao"))

                    x.evtAltContratual.altContratual.infoContrato.horContratual.tmpParc = CSByte(func("TrabalhoParcial"))


                    If tpJornada <> 9 Then

                        Dim sql2 As String

                        ' Composition type 2 collapses the days into distinct day codes under day
                        ' 8, exactly as in the admission.
                        If CInt(rsHor("TipoComposicao")) = 2 Then
                            sql2 = $"SELECT DISTINCT 8 AS NrDia, CodHorarioDia FROM HorariosComposicao" &
                                    $" WHERE CodHorarioPai = {func("Horario")}" &
                                    " AND CodHorarioDia > 0"
                        Else
                            sql2 = $"SELECT * FROM HorariosComposicao" &
                                   $" WHERE CodHorarioPai = {func("Horario")}" &
                                   " AND CodHorarioDia > 0"
                        End If

                        Dim rsComp As IRecordset = MyApp.db.ExecuteDataSet(sql2, True, Nothing)

                        ' Created before the loop, so a composition with no qualifying rows leaves
                        ' an empty horario list.
                        x.evtAltContratual.altContratual.infoContrato.horContratual.horario = New List(Of S2206.THorario)

                        Do While Not rsComp.EOF
                            Dim y As New S2206.THorario With {
                                .dia = CSByte(rsComp("NrDia")),
                                .codHorContrat = CInt(rsComp("CodHorarioDia")).ToString
                            }
                            x.evtAltContratual.altContratual.infoContrato.horContratual.horario.Add(y)
                            rsComp.MoveNext()
                        Loop

                    End If

                End If
            End If

            ' Membership follows the admission rule: one entry carrying the union CNPJ from
            ' ObterInfoSind.
            If CBool(func("Sindicalizado")) Then

                x.evtAltContratual.altContratual.infoContrato.filiacaoSindical = New List(Of S2206.eSocialEvtAltContratualAltContratualInfoContratoFiliacaoSindical)

                Dim y As New S2206.eSocialEvtAltContratualAltContratualInfoContratoFiliacaoSindical With {
                    .cnpjSindTrab = nrCnpjSind
                }

                x.evtAltContratual.altContratual.infoContrato.filiacaoSindical.Add(y)
            End If


            If covidOcorreuThisAltSalarial Then

                ' The observation list gets exactly one entry, the note returned by the COVID
                ' helper, and exists only when that helper reported a change.
                x.evtAltContratual.altContratual.infoContrato.observacoes = New List(Of S2206.eSocialEvtAltContratualAltContratualInfoContratoObservacoes)

                Dim z As New S2206.eSocialEvtAltContratualAltContratualInfoContratoObservacoes With {
                    .observacao = obsCovid
                }

                x.evtAltContratual.altContratual.infoContrato.observacoes.Add(z)

                ' The history row is marked while the event is only being added to the batch,
                ' before any send result exists.
                CovidAtualizarHistCargosSalarios(idHistCargosSalarios)

            End If

            ' The event is queued with this item's DbEvento, after the history row was tagged when
            ' a COVID change applied.
            mGuia.GerenciadorLote.AdicionarEvento(x, mGuia.DbEvento)

            Return True

        End Function

        ''' <summary>
        ''' Tags the salary-history reason to show that the S-2206 is being sent. Text without
        ''' "2206" gets " [S-2206 enviando]" appended, so "Acordo" becomes "Acordo [S-2206
        ''' enviando]". Text holding "2206 falhou" has that part replaced by "2206 enviando". Any
        ''' other text that already mentions 2206 is left as it is.
        ''' </summary>
        Private Sub CovidAtualizarHistCargosSalarios(idHistCargosSalarios As Integer)

            Dim rs = MyApp.db.ExecuteDataSet("SELECT * FROM HistCargosSalarios" &
                                             $" WHERE HistCargosSalariosID = {idHistCargosSalarios}", False, "HistCargosSalariosID")

            ' A missing history row ends the method silently; the caller still queues its event.
            If rs.EOF Then Return

            Dim valueMotivo = CStr(rs("Motivo"))

            ' Any occurrence of "2206" sends the text to the Replace branch, so "Reajuste [S-2206
            ' falhou]" becomes "Reajuste [S-2206 enviando]", while "Reajuste [S-2206 enviando]"
            ' stays as it is and no write follows.
            If valueMotivo.IndexOf("2206") < 0 Then
                valueMotivo &= " [S-2206 enviando]"
            Else
                valueMotivo = valueMotivo.Replace("2206 falhou", "2206 enviando")
            End If

            ' Writing only when the text changed skips the update for a row that is already
            ' marked.
            If valueMotivo <> CStr(rs("Motivo")) Then

                ' The recordset was opened with False and HistCargosSalariosID as its key column,
                ' unlike the other queries here that pass True and Nothing; Edit, the assignment
                ' and Update(False) write the new reason back.
                rs.Edit()
                rs("Motivo") = valueMotivo
                rs.Update(False)

            End If

        End Sub

        ''' <summary>
        ''' Start of a worker without an employment contract. The initial-load test uses the
        ''' recorded admission date only, with no transfer date involved.
        ''' </summary>
        Private Function GerarRegistro2300(item As ItemFiltro, func As IRecordset) As Boolean

            Dim funcId = CInt(func("FuncionarioID"))

            Dim rsDoc = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {funcId}", True, Nothing)
            Dim rsEnd = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioEndereco WHERE FuncionarioID = {funcId}", True, Nothing)
            ' The worker's address is reached through the EnderecoID of the FuncionarioEndereco
            ' row, as in the admission; the contact fields are read from that same row further
            ' down.
            Dim rsEndFunc = MyApp.db.ExecuteDataSet($"SELECT * FROM Enderecos WHERE EnderecoID = {rsEnd("EnderecoID")}", True, Nothing)

            ' Both flags must be true, so a dependant with only one of them is not sent in this
            ' event.
            Dim rsDep = MyApp.db.ExecuteDataSet("SELECT * FROM FuncionarioDependentes" &
                                                $" WHERE FuncionarioID = {funcId}" &
                                                $" AND DependIRRF = {DbHelper.BooleanToDbString(True)}" &
                                                $" AND DependSalFam = {DbHelper.BooleanToDbString(True)}", True, Nothing)

            ' The salary is looked up once and, together with the category, decides whether the
            ' remuneration group is sent.
            Dim salario = ObterSalario(funcId, CShort(func("TipoSalario")))

            ' Example: an admission a year before the start of non-periodic events gives cadIni
            ' true and a period at the start date, while an admission after it gives cadIni false
            ' and its own period.
            Dim admPrelimAntesInicio As Boolean = CDate(func("Admissao")) < mGuia.Empregador.DtInicioEsocialNaoPeriodicos
            Dim dtIniEsocialEvento As Date = If(admPrelimAntesInicio, mGuia.Empregador.DtInicioEsocialNaoPeriodicos, CDate(func("Admissao")))

            mGuia.CriarDbEvento(item.IdRegistroWelralix,
                                FuncHelper.DescRegistro(func, True, Nothing),
                                ConvDtPeriodo(dtIniEsocialEvento),
                                Nothing, 0)

            ' indRetif is fixed at 1 and no receipt is sent in this builder.
            Dim x = New S2300.eSocial With {
                .evtTSVInicio = New S2300.eSocialEvtTSVInicio With {
                    .Id = mGuia.DbEvento.IdEvento,
                    .ideEvento = New S2300.TIdeEveTrab With {
                        .indRetif = 1,
                        .tpAmb = IdeEvento.Ambiente,
                        .procEmi = IdeEvento.ProcessoEmissao,
                        .verProc = IdeEvento.VersaoAplicativoEmissor
                    },
                    .ideEmpregador = New S2300.TEmpregador With {
                        .tpInsc = mGuia.Empregador.TipoInscricaoArquivo,
                        .nrInsc = mGuia.Empregador.NrInscricaoArquivo
                    },
                    .trabalhador = New S2300.eSocialEvtTSVInicioTrabalhador With {
                        .cpfTrab = ConvStr(rsDoc("CPF")),
                        .nisTrab = FuncHelper.NisTrabalhador(func, rsDoc),
                        .nmTrab = ConvStr(func("Nome")),
                        .sexo = ConvSexo(CByte(func("Sexo"))),
                        .racaCor = ConvRacaCor(CStr(func.FieldVal("Raca"))),
                        .grauInstr = ConvGrauInstrucao(CByte(func.FieldVal("Instrucao")))
                    }
                }
            }

            If CByte(func("EstCivil")) > 0 Then
                x.evtTSVInicio.trabalhador.estCiv = ConvEstadoCivil(CByte(func.FieldVal("EstCivil")))
                x.evtTSVInicio.trabalhador.estCivSpecified = True
            End If

            Dim nacionalidade As String

            If Not String.IsNullOrEmpty(CStr(rsDoc("EstrangeiroPaisOrigem"))) Then
                nacionalidade = MyApp.ListasFixas.RetornarPaisEsocial(CStr(rsDoc("EstrangeiroPaisOrigem")))
            Else
                nacionalidade = MyApp.ListasFixas.RetornarPaisEsocial(CStr(func("Nacionalidade")))
            End If

            ' nascimento is created after the birth country is computed, the reverse of the
            ' admission, but the fields set on it are the same.
            x.evtTSVInicio.trabalhador.nascimento = New S2300.eSocialEvtTSVInicioTrabalhadorNascimento With {
                .dtNascto = CDate(func("Nascimento"))
            }

            If FuncHelper.PaisBrasil(nacionalidade) Then
                x.evtTSVInicio.trabalhador.nascimento.codMunic = ConvStr(rsDoc("CodMunicipioNascimento"))
            End If

            If Not String.IsNullOrEmpty(CStr(rsDoc("UFNaturalidade"))) Then x.evtTSVInicio.trabalhador.nascimento.uf = ConvStr(rsDoc("UFNaturalidade"))

            x.evtTSVInicio.trabalhador.nascimento.paisNascto = nacionalidade
            x.evtTSVInicio.trabalhador.nascimento.paisNac = MyApp.ListasFixas.RetornarPaisEsocial(CStr(func("Nacionalidade")))

            If Not String.IsNullOrEmpty(CStr(rsDoc("NomeMae"))) Then x.evtTSVInicio.trabalhador.nascimento.nmMae = ConvStr(rsDoc("NomeMae"))
            If Not String.IsNullOrEmpty(CStr(rsDoc("NomePai"))) Then x.evtTSVInicio.trabalhador.nascimento.nmPai = ConvStr(rsDoc("NomePai"))

            ' Documents follow the admission rules: a container when any number starts with a
            ' nonzero value, then each document with its optional dates.
            Dim rgCtps = (Val(rsDoc("CartProf")) > 0)
            Dim rgRic = (Val(rsDoc("RicNr")) > 0)
            Dim rgRg = (Val(rsDoc("RG")) > 0)
            Dim rgRne = (Val(rsDoc("RneNr")) > 0)
            Dim rgOc = (Val(rsDoc("OcNr")) > 0)
            Dim rgCnh = (Val(rsDoc("CNHNumero")) > 0)

            If rgCtps Or rgRic Or rgRg Or rgRne Or rgOc Or rgCnh Then

                x.evtTSVInicio.trabalhador.documentos = New S2300.eSocialEvtTSVInicioTrabalhadorDocumentos
            End If

            If rgCtps Then

                x.evtTSVInicio.trabalhador.documentos.CTPS = New S2300.TCtps With {
                    .nrCtps = ConvStr(rsDoc("CartProf")),
                    .serieCtps = ConvStr(rsDoc("CartProfSerie")),
                    .ufCtps = ConvStr(rsDoc("CartProfUF"))
                }

            End If

            If rgRic Then

                x.evtTSVInicio.trabalhador.documentos.RIC = New S2300.TRic With {
                    .nrRic = ConvStr(rsDoc("RicNr")),
                    .orgaoEmissor = ConvStr(rsDoc("RicOrgaoEmissor"))
                }

                If DataHora.TemData(CDate(rsDoc("RicDtExpedicao"))) Then
                    x.evtTSVInicio.trabalhador.documentos.RIC.dtExped = CDate(rsDoc("RicDtExpedicao"))
                    x.evtTSVInicio.trabalhador.documentos.RIC.dtExpedSpecified = True
                End If

            End If

            If rgRg Then

                x.evtTSVInicio.trabalhador.documentos.RG = New S2300.TRg With {
                    .nrRg = ConvStr(rsDoc("RG")),
                    .orgaoEmissor = ConvStr(rsDoc("RGOrgaoExpedidor"))
                }

                If DataHora.TemData(CDate(rsDoc("RGEmissao"))) Then
                    x.evtTSVInicio.trabalhador.documentos.RG.dtExped = CDate(rsDoc("RGEmissao"))
                    x.evtTSVInicio.trabalhador.documentos.RG.dtExpedSpecified = True
                End If
            End If

            If rgRne Then

                x.evtTSVInicio.trabalhador.documentos.RNE = New S2300.TRne With {
                    .nrRne = ConvStr(rsDoc("RneNr")),
                    .orgaoEmissor = ConvStr(rsDoc("RneOrgaoEmissor"))
                }

                If DataHora.TemData(CDate(rsDoc("RneDtExpedicao"))) Then
                    x.evtTSVInicio.trabalhador.documentos.RNE.dtExped = CDate(rsDoc("RneDtExpedicao"))
                    x.evtTSVInicio.trabalhador.documentos.RNE.dtExpedSpecified = True
                End If

            End If

            If rgOc Then

                x.evtTSVInicio.trabalhador.documentos.OC = New S2300.TOc With {
                    .nrOc = ConvStr(rsDoc("OcNr")),
                    .orgaoEmissor = ConvStr(rsDoc("OcOrgaoEmissor"))
                }

                If DataHora.TemData(CDate(rsDoc("OcDtExpedicao"))) Then
                    x.evtTSVInicio.trabalhador.documentos.OC.dtExped = CDate(rsDoc("OcDtExpedicao"))
                    x.evtTSVInicio.trabalhador.documentos.OC.dtExpedSpecified = True
                End If

                If DataHora.TemData(CDate(rsDoc("OcDtValidade"))) Then
                    x.evtTSVInicio.trabalhador.documentos.OC.dtValid = CDate(rsDoc("OcDtValidade"))
                    x.evtTSVInicio.trabalhador.documentos.OC.dtValidSpecified = True
                End If

            End If

            If rgCnh Then

                x.evtTSVInicio.trabalhador.documentos.CNH = New S2300.TCnh With {
                     .nrRegCnh = ConvStr(rsDoc("CNHNumero")),
                     .ufCnh = ConvStr(rsDoc("CNHUF")),
                     .dtValid = CDate(rsDoc("CNHVencimento")),
                     .categoriaCnh = ConvStr(rsDoc("CNHCategoria"))}

            End If


            ' Address fields come from Enderecos only when that row exists; otherwise no endereco
            ' is sent.
            If Not rsEndFunc.EOF Then

                x.evtTSVInicio.trabalhador.endereco = New S2300.eSocialEvtTSVInicioTrabalhadorEndereco

                Dim n As New S2300.TEnderecoBrasil

                x.evtTSVInicio.trabalhador.endereco.Item = n
                n.tpLograd = ConvStr(rsEndFunc("TipoLogradouro"))
                n.dscLograd = ConvStr(rsEndFunc("Logradouro"))
                n.nrLograd = FuncHelper.NumeroLogradouro(CStr(rsEndFunc("PosicaoDeterminante")))

                ' Complement and district are sent only when filled, unlike in the admission's
                ' address block.
                If Not String.IsNullOrEmpty(ConvStr(rsEndFunc("Complemento"))) Then n.complemento = ConvStr(rsEndFunc("Complemento"))

                If Not String.IsNullOrEmpty(CStr(rsEndFunc("Bairro"))) Then n.bairro = ConvStr(rsEndFunc("Bairro"))
                n.cep = ConvStr(rsEndFunc("CEP"))
                n.codMunic = ConvStr(rsEndFunc("CodMunicipio"))
                n.uf = ConvStr(rsEndFunc("UF"))

            End If


            ' Foreign-worker data keys on paisNac and skips the arrival date for class 6, as in
            ' the admission.
            If Not FuncHelper.PaisBrasil(x.evtTSVInicio.trabalhador.nascimento.paisNac) Then

                x.evtTSVInicio.trabalhador.trabEstrangeiro = New S2300.TTrabEstrang With {
                    .classTrabEstrang = CSByte(rsDoc("EstrangeiroClassif"))}

                If x.evtTSVInicio.trabalhador.trabEstrangeiro.classTrabEstrang <> 6 Then

                    x.evtTSVInicio.trabalhador.trabEstrangeiro.dtChegada = CDate(rsDoc("EstrangeiroDtChegada"))
                    x.evtTSVInicio.trabalhador.trabEstrangeiro.dtChegadaSpecified = True

                End If

                x.evtTSVInicio.trabalhador.trabEstrangeiro.casadoBr = ConvBool(CBool(rsDoc("EstrangeiroCasadoNoBrasil")))
                x.evtTSVInicio.trabalhador.trabEstrangeiro.filhosBr = ConvBool(CBool(rsDoc("EstrangeiroFilhosNoBrasil")))

            End If

            Dim deficiencia = CShort(rsDoc("Deficiencia"))
            ' Same mapping as the admission, but without infoCota.
            If deficiencia > 0 Then

                x.evtTSVInicio.trabalhador.infoDeficiencia = New S2300.eSocialEvtTSVInicioTrabalhadorInfoDeficiencia With {
                    .defFisica = ConvBool(deficiencia = 1),
                    .defVisual = ConvBool(deficiencia = 3),
                    .defAuditiva = ConvBool(deficiencia = 2),
                    .defMental = ConvBool(deficiencia = 4),
                    .defIntelectual = ConvBool(deficiencia = 4),
                    .reabReadap = ConvBool(deficiencia = 6)}

            End If

            ' Because of the filtered query, the list holds only dependants stored with both flags
            ' true, so depIRRF and depSF are true for each entry.
            If Not rsDep.EOF Then
                x.evtTSVInicio.trabalhador.dependente = New List(Of S2300.TDependente)(rsDep.RecordCount)
            End If

            Do While Not rsDep.EOF

                Dim dependente As New S2300.TDependente With {
                    .tpDep = FuncHelper.ConvTipoDependente(CByte(rsDep("Tipo"))),
                    .nmDep = ConvStr(rsDep("Nome")),
                    .dtNascto = CDate(rsDep("Nascimento")),
                    .cpfDep = FuncHelper.CpfDependente(CByte(rsDep("TipoIdent")), CStr(rsDep("Identificacao"))),
                    .depIRRF = ConvBool(CBool(rsDep("DependIRRF"))),
                    .depSF = ConvBool(CBool(rsDep("DependSalFam"))),
                    .incTrab = ConvBool(CBool(rsDep("IncapTrabalho")))}

                x.evtTSVInicio.trabalhador.dependente.Add(dependente)

                rsDep.MoveNext()

            Loop

            ' Contact data follows the admission: each of phone, mobile and e-mail is sent only
            ' when filled, and contato only when at least one is.
            Dim hasFone = Not String.IsNullOrEmpty(CStr(rsEnd("Telefone")))
            Dim hasCelular = Not String.IsNullOrEmpty(CStr(rsEnd("Celular")))
            Dim hasEmail = Not String.IsNullOrEmpty(CStr(rsEnd("EMail")))

            If hasFone Or hasCelular Or hasEmail Then

                x.evtTSVInicio.trabalhador.contato = New S2300.TContato

                If hasFone Then x.evtTSVInicio.trabalhador.contato.fonePrinc = Telefone(CStr(rsEnd("DddTelefone")), CStr(rsEnd("Telefone")))
                If hasCelular Then x.evtTSVInicio.trabalhador.contato.foneAlternat = Telefone(CStr(rsEnd("DddCelular")), CStr(rsEnd("Celular")))
                If hasEmail Then x.evtTSVInicio.trabalhador.contato.emailPrinc = ConvStr(rsEnd("EMail"))

            End If

            ' cadIni reflects the initial-load test above, and dtInicio is the recorded admission
            ' date even when the period was moved to the start date.
            x.evtTSVInicio.infoTSVInicio = New S2300.eSocialEvtTSVInicioInfoTSVInicio With {
                .cadIni = ConvBool(admPrelimAntesInicio),
                .codCateg = FuncHelper.CodCategArquivo(func("CategTrabalhadorEsocial")),
                .dtInicio = CDate(func("Admissao"))
            }

            With x.evtTSVInicio

                ' The nature of activity is sent only for categories 201, 202, 401, 731, 734 and
                ' 738.
                Select Case CInt(func("CategTrabalhadorEsocial"))

                    Case 201, 202, 401, 731, 734, 738
                        .infoTSVInicio.natAtividade = FuncHelper.ConvNaturezaAtividade(CStr(func("Vinculo")))
                        .infoTSVInicio.natAtividadeSpecified = True

                End Select


                ' Categories 901 and 903 to 905 send the position only when CodCargo is above 0;
                ' all others always send it, so infoComplementares is always created for them.
                ' Categories 305, 721, 722 and 771 send the salary even when it is 0, while the
                ' others send it only when it is above 0.
                Dim infoCargo As Boolean
                ' Example: category 903 with CodCargo 0 sends no cargoFuncao, while 902 always
                ' sends it, because 902 falls outside the listed values.
                Select Case CInt(func("CategTrabalhadorEsocial"))
                    Case 901, 903 To 905 : infoCargo = CInt(func("CodCargo")) > 0
                    Case Else : infoCargo = True
                End Select

                Dim infoSalario As Boolean
                ' Example: category 305 with a salary of 0 still gets the remuneration group,
                ' while category 201 with 0 gets none.
                Select Case CInt(func("CategTrabalhadorEsocial"))
                    Case 305, 721, 722, 771 : infoSalario = True
                    Case Else : infoSalario = salario > 0
                End Select

                ' The FGTS group exists only for category 721; no other category reads OpcaoFGTS
                ' in this event.
                Dim infoFgts = (CInt(func("CategTrabalhadorEsocial")) = 721)

                ' Category 901 is also under the CodCargo rule above, so an internship with
                ' CodCargo 0 and no salary still creates infoComplementares through this flag
                ' alone.
                Dim infoEstagiario = (CInt(func("CategTrabalhadorEsocial")) = 901)

                ' infoComplementares must exist before any child is set, and each child below
                ' checks the same flag that created it.
                If infoCargo Or infoSalario Or infoFgts Or infoEstagiario Then
                    .infoTSVInicio.infoComplementares = New S2300.eSocialEvtTSVInicioInfoTSVInicioInfoComplementares
                End If

                If infoCargo Then
                    .infoTSVInicio.infoComplementares.cargoFuncao = New S2300.eSocialEvtTSVInicioInfoTSVInicioInfoComplementaresCargoFuncao With {
                        .codCargo = CInt(func("CodCargo")).ToString
                    }
                End If

                If infoSalario Then
                    .infoTSVInicio.infoComplementares.remuneracao = New S2300.TRemun With {
                        .vrSalFx = ConvDec(salario, 2),
                        .undSalFixo = FuncHelper.UnidadeSalarioFixo(CShort(func("TipoSalario")))}
                End If

                If infoFgts Then

                    ' opcFGTS follows the admission rule: 1 with the option date, 2 without it.
                    Dim opcaoFgts As Boolean = CBool(func("OpcaoFGTS"))

                    .infoTSVInicio.infoComplementares.fgts = New S2300.eSocialEvtTSVInicioInfoTSVInicioInfoComplementaresFgts With {
                        .opcFGTS = CSByte(If(opcaoFgts, 1, 2))
                    }

                    If opcaoFgts = True Then
                        .infoTSVInicio.infoComplementares.fgts.dtOpcFGTS = CDate(func("DataOpcao"))
                        .infoTSVInicio.infoComplementares.fgts.dtOpcFGTSSpecified = True
                    End If

                End If

                ' For category 901 the internship group is built only when the
                ' FuncionarioEstagiario row exists.
                If infoEstagiario Then

                    Dim rsEstag As IRecordset
                    ' Without a FuncionarioEstagiario row, category 901 keeps infoComplementares
                    ' with only the position and salary children that the other flags allow.
                    rsEstag = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioEstagiario WHERE FuncionarioID = {funcId}", True, Nothing)

                    If Not rsEstag.EOF Then

                        With .infoTSVInicio.infoComplementares

                            ' vlrBolsaSpecified reads the vlrBolsa assigned earlier in the same
                            ' initializer, so a zero grant omits the value. That member order must
                            ' be kept.
                            .infoEstagiario = New S2300.eSocialEvtTSVInicioInfoTSVInicioInfoComplementaresInfoEstagiario With {
                                .natEstagio = ConvStr(rsEstag("NatEstagio")),
                                .nivEstagio = CSByte(rsEstag("NivEstagio")),
                                .areaAtuacao = ConvStr(rsEstag("AreaAtuacao")),
                                .nrApol = ConvStr(rsEstag("NrApolice")),
                                .vlrBolsa = ConvDec(CDec(rsEstag("VlrBolsa")), 2),
                                .vlrBolsaSpecified = (.vlrBolsa > 0),
                                .dtPrevTerm = CDate(rsEstag("DtPrevTermino")),
                                .instEnsino = New S2300.eSocialEvtTSVInicioInfoTSVInicioInfoComplementaresInfoEstagiarioInstEnsino With {
                                    .cnpjInstEnsino = ConvStr(rsEstag("CnpjInstEnsino")),
                                    .nmRazao = ConvStr(rsEstag("NomeInstEnsino"))
                                }
                            }

                            ' The institution address id comes from InstEnsinoEnderecoId; when no
                            ' Enderecos row matches, instEnsino keeps only its CNPJ and name.
                            Dim rsEnderecoInstituicao = MyApp.db.ExecuteDataSet(
                                $"SELECT * FROM Enderecos WHERE EnderecoID = {rsEstag("InstEnsinoEnderecoId")}", True, Nothing)

                            ' Institution address fields are filled only when its Enderecos row
                            ' exists.
                            If Not rsEnderecoInstituicao.EOF Then
                                .infoEstagiario.instEnsino.dscLograd = ConvStr(rsEnderecoInstituicao("Logradouro"))
                                .infoEstagiario.instEnsino.nrLograd = FuncHelper.NumeroLogradouro(
                                    CStr(rsEnderecoInstituicao("PosicaoDeterminante")))
                                .infoEstagiario.instEnsino.bairro = ConvStr(rsEnderecoInstituicao("Bairro"))
                                .infoEstagiario.instEnsino.cep = ConvStr(rsEnderecoInstituicao("CEP"))
                                .infoEstagiario.instEnsino.codMunic = ConvStr(rsEnderecoInstituicao("CodMunicipio"))
                                .infoEstagiario.instEnsino.uf = ConvStr(rsEnderecoInstituicao("UF"))
                            End If

                            ' The integration agent and supervisor groups are sent only when their
                            ' CNPJ or CPF is filled.
                            If Not String.IsNullOrEmpty(CStr(rsEstag("CnpjAgntInteg"))) Then

                                .infoEstagiario.ageIntegracao = New S2300.eSocialEvtTSVInicioInfoTSVInicioInfoComplementaresInfoEstagiarioAgeIntegracao With {
                                    .cnpjAgntInteg = ConvStr(rsEstag("CnpjAgntInteg")),
                                    .nmRazao = ConvStr(rsEstag("NomeAgntInteg"))
                                }

                                ' The agent's address is looked up only after the CNPJ check
                                ' passes, through AgntIntegEnderecoId, and like the institution's
                                ' it is filled only when the row exists.
                                Dim rsEnderecoAgenteIntegracao = MyApp.db.ExecuteDataSet(
                                    $"SELECT * FROM Enderecos WHERE EnderecoID = {rsEstag("AgntIntegEnderecoId")}", True, Nothing)

                                If Not rsEnderecoAgenteIntegracao.EOF Then
                                    .infoEstagiario.ageIntegracao.dscLograd = ConvStr(rsEnderecoAgenteIntegracao("Logradouro"))
                                    .infoEstagiario.ageIntegracao.nrLograd = FuncHelper.NumeroLogradouro(
                                        CStr(rsEnderecoAgenteIntegracao("PosicaoDeterminante")))
                                    .infoEstagiario.ageIntegracao.bairro = ConvStr(rsEnderecoAgenteIntegracao("Bairro"))
                                    .infoEstagiario.ageIntegracao.cep = ConvStr(rsEnderecoAgenteIntegracao("CEP"))
                                    .infoEstagiario.ageIntegracao.codMunic = ConvStr(rsEnderecoAgenteIntegracao("CodMunicipio"))
                                    .infoEstagiario.ageIntegracao.uf = ConvStr(rsEnderecoAgenteIntegracao("UF"))
                                End If
                            End If

                            ' The supervisor's CPF and name travel together; a name stored with an
                            ' empty CPF sends no supervisor group.
                            If Not String.IsNullOrEmpty(CStr(rsEstag("CpfSupervisor"))) Then
                                .infoEstagiario.supervisorEstagio = New S2300.eSocialEvtTSVInicioInfoTSVInicioInfoComplementaresInfoEstagiarioSupervisorEstagio With {
                                    .cpfSupervisor = ConvStr(rsEstag("CpfSupervisor")),
                                    .nmSuperv = ConvStr(rsEstag("NomeSupervisor"))
                                }
                            End If

                        End With


                    End If 'fim se rsEstag.eof

                End If

            End With

            ' The event is queued with this item's DbEvento; this builder has no path that returns
            ' False.
            mGuia.GerenciadorLote.AdicionarEvento(x, mGuia.DbEvento)

            Return True

        End Function

        ''' <summary>
        ''' Contract change for a worker without an employment contract. Period and dtAlteracao come
        ''' from Opções.DtAlteracao, and indRetif is 1. The category rules match GerarRegistro2300,
        ''' but there is no FGTS group.
        ''' </summary>
        Private Function GerarRegistro2306(item As ItemFiltro, func As IRecordset) As Boolean

            Dim funcId = CInt(func("FuncionarioID"))

            Dim rsDoc = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {funcId}", True, Nothing)

            Dim rsEmp As IRecordset = MyApp.db.ExecuteDataSet("SELECT TipoIdent, Identificacao" &
                                                              $" FROM Empresas WHERE Empresa = {func("Empresa")}", True, Nothing)

            ' The salary, with the category, decides whether remuneracao is sent.
            Dim salario = ObterSalario(funcId, CShort(func("TipoSalario")))

            Dim nrCnpjSind As String = Nothing
            Dim mesDissidio As SByte
            FuncHelper.ObterInfoSind(CShort(func("Sindicato")), CShort(func("Empresa")), nrCnpjSind, mesDissidio)

            ' The period and dtAlteracao both come from Opções.DtAlteracao; no COVID date is
            ' considered in this event.
            mGuia.CriarDbEvento(item.IdRegistroWelralix,
                                FuncHelper.DescRegistro(func, True, Nothing),
                                ConvDtPeriodo(Opções.DtAlteracao),
                                Nothing, 0)

            ' The category code sits in ideTrabSemVinculo with the CPF and NIS, rather than in an
            ' info block as in S-2300.
            Dim x = New S2306.eSocial With {
                .evtTSVAltContr = New S2306.eSocialEvtTSVAltContr With {
                    .Id = mGuia.DbEvento.IdEvento,
                    .ideEvento = New S2306.TIdeEveTrab With {
                        .indRetif = 1,
                        .tpAmb = IdeEvento.Ambiente,
                        .procEmi = IdeEvento.ProcessoEmissao,
                        .verProc = IdeEvento.VersaoAplicativoEmissor
                    },
                    .ideEmpregador = New S2306.TEmpregador With {
                        .tpInsc = mGuia.Empregador.TipoInscricaoArquivo,
                        .nrInsc = mGuia.Empregador.NrInscricaoArquivo
                    },
                    .ideTrabSemVinculo = New S2306.eSocialEvtTSVAltContrIdeTrabSemVinculo With {
                        .cpfTrab = ConvStr(rsDoc("CPF")),
                        .nisTrab = FuncHelper.NisTrabalhador(func, rsDoc),
                        .codCateg = FuncHelper.CodCategArquivo(func("CategTrabalhadorEsocial"))
                    },
                    .infoTSVAlteracao = New S2306.eSocialEvtTSVAltContrInfoTSVAlteracao With {
                        .dtAlteracao = Opções.DtAlteracao
                    }
                }
            }

            With x.evtTSVAltContr

                ' natAtividade is sent for the same six categories as in S-2300.
                Select Case CInt(func("CategTrabalhadorEsocial"))

                    Case 201, 202, 401, 731, 734, 738
                        .infoTSVAlteracao.natAtividade = FuncHelper.ConvNaturezaAtividade(CStr(func("Vinculo")))
                        .infoTSVAlteracao.natAtividadeSpecified = True

                End Select


                Dim infoCargo As Boolean
                Select Case CInt(func("CategTrabalhadorEsocial"))
                    ' Position and salary rules match S-2300: 901 and 903 to 905 need CodCargo
                    ' above 0, and 305, 721, 722 and 771 send the salary even when it is 0.
                    Case 901, 903 To 905 : infoCargo = CInt(func("CodCargo")) > 0
                    Case Else : infoCargo = True
                End Select

                Dim infoSalario As Boolean
                Select Case CInt(func("CategTrabalhadorEsocial"))
                    Case 305, 721, 722, 771 : infoSalario = True
                    Case Else : infoSalario = salario > 0
                End Select

                Dim infoEstagiario = (CInt(func("CategTrabalhadorEsocial")) = 901)

                ' Only three flags can create infoComplementares here; category 721, with no FGTS
                ' group, still gets it through its salary flag, which is always true.
                If infoCargo Or infoSalario Or infoEstagiario Then
                    .infoTSVAlteracao.infoComplementares = New S2306.eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementares
                End If

                If infoCargo Then
                    .infoTSVAlteracao.infoComplementares.cargoFuncao = New S2306.eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresCargoFuncao With {
                        .codCargo = CInt(func("CodCargo")).ToString
                    }
                End If

                If infoSalario Then
                    .infoTSVAlteracao.infoComplementares.remuneracao = New S2306.TRemun With {
                        .vrSalFx = ConvDec(salario, 2),
                        .undSalFixo = FuncHelper.UnidadeSalarioFixo(CShort(func("TipoSalario")))}
                End If

                If infoEstagiario Then

                    Dim rsEstag As IRecordset
                    ' Without a FuncionarioEstagiario row, category 901 keeps only the position
                    ' and salary children allowed by the other flags.
                    rsEstag = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioEstagiario WHERE FuncionarioID = {funcId}", True, Nothing)

                    If Not rsEstag.EOF Then

                        With .infoTSVAlteracao.infoComplementares

                            ' Same dependency as in the S-2300 internship block: vlrBolsaSpecified
                            ' is computed from the vlrBolsa assigned just above it in the
                            ' initializer, so a zero grant is omitted.
                            .infoEstagiario = New S2306.eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresInfoEstagiario With {
                                .natEstagio = ConvStr(rsEstag("NatEstagio")),
                                .nivEstagio = CSByte(rsEstag("NivEstagio")),
                                .areaAtuacao = ConvStr(rsEstag("AreaAtuacao")),
                                .nrApol = ConvStr(rsEstag("NrApolice")),
                                .vlrBolsa = ConvDec(CDec(rsEstag("VlrBolsa")), 2),
                                .vlrBolsaSpecified = (.vlrBolsa > 0),
                                .dtPrevTerm = CDate(rsEstag("DtPrevTermino")),
                                .instEnsino = New S2306.eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresInfoEstagiarioInstEnsino With {
                                    .cnpjInstEnsino = ConvStr(rsEstag("CnpjInstEnsino")),
                                    .nmRazao = ConvStr(rsEstag("NomeInstEnsino"))
                                }
                            }

                            ' When no Enderecos row matches InstEnsinoEnderecoId, instEnsino keeps
                            ' only its CNPJ and name.
                            Dim rsEnderecoInstituicao = MyApp.db.ExecuteDataSet(
                                $"SELECT * FROM Enderecos WHERE EnderecoID = {rsEstag("InstEnsinoEnderecoId")}", True, Nothing)

                            If Not rsEnderecoInstituicao.EOF Then
                                .infoEstagiario.instEnsino.dscLograd = ConvStr(rsEnderecoInstituicao("Logradouro"))
                                .infoEstagiario.instEnsino.nrLograd = FuncHelper.NumeroLogradouro(
                                    CStr(rsEnderecoInstituicao("PosicaoDeterminante")))
                                .infoEstagiario.instEnsino.bairro = ConvStr(rsEnderecoInstituicao("Bairro"))
                                .infoEstagiario.instEnsino.cep = ConvStr(rsEnderecoInstituicao("CEP"))
                                .infoEstagiario.instEnsino.codMunic = ConvStr(rsEnderecoInstituicao("CodMunicipio"))
                                .infoEstagiario.instEnsino.uf = ConvStr(rsEnderecoInstituicao("UF"))
                            End If

                            ' The integration agent group and its address are sent only when
                            ' CnpjAgntInteg is filled.
                            If Not String.IsNullOrEmpty(CStr(rsEstag("CnpjAgntInteg"))) Then

                                .infoEstagiario.ageIntegracao = New S2306.eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresInfoEstagiarioAgeIntegracao With {
                                    .cnpjAgntInteg = ConvStr(rsEstag("CnpjAgntInteg")),
                                    .nmRazao = ConvStr(rsEstag("NomeAgntInteg"))
                                }

                                Dim rsEnderecoAgenteIntegracao = MyApp.db.ExecuteDataSet(
                                    $"SELECT * FROM Enderecos WHERE EnderecoID = {rsEstag("AgntIntegEnderecoId")}", True, Nothing)

                                If Not rsEnderecoAgenteIntegracao.EOF Then
                                    .infoEstagiario.ageIntegracao.dscLograd = ConvStr(rsEnderecoAgenteIntegracao("Logradouro"))
                                    .infoEstagiario.ageIntegracao.nrLograd = FuncHelper.NumeroLogradouro(
                                        CStr(rsEnderecoAgenteIntegracao("PosicaoDeterminante")))
                                    .infoEstagiario.ageIntegracao.bairro = ConvStr(rsEnderecoAgenteIntegracao("Bairro"))
                                    .infoEstagiario.ageIntegracao.cep = ConvStr(rsEnderecoAgenteIntegracao("CEP"))
                                    .infoEstagiario.ageIntegracao.codMunic = ConvStr(rsEnderecoAgenteIntegracao("CodMunicipio"))
                                    .infoEstagiario.ageIntegracao.uf = ConvStr(rsEnderecoAgenteIntegracao("UF"))
                                End If
                            End If

                            ' A supervisor name stored with an empty CPF sends no supervisor
                            ' group.
                            If Not String.IsNullOrEmpty(CStr(rsEstag("CpfSupervisor"))) Then
                                .infoEstagiario.supervisorEstagio = New S2306.eSocialEvtTSVAltContrInfoTSVAlteracaoInfoComplementaresInfoEstagiarioSupervisorEstagio With {
                                    .cpfSupervisor = ConvStr(rsEstag("CpfSupervisor")),
                                    .nmSuperv = ConvStr(rsEstag("NomeSupervisor"))
                                }
                            End If

                        End With


                    End If 'fim se rsEstag.eof

                End If

            End With

            ' The event is queued with this item's DbEvento; like every builder in this class, the
            ' method returns True once it reaches this point.
            mGuia.GerenciadorLote.AdicionarEvento(x, mGuia.DbEvento)

            Return True

        End Function

    End Class

End Namespace
