Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Linq
Imports Welralix.Sped
Imports Welralix.Sped.Esocial

''' <summary>
''' Eventos > Mensageria eSocial behind the licence check (ProgramaTeste), version S-1.3: the window's list of event types;
''' per event family, database rows -> FiltroXml.FiltrarEvento -> the type's generator -> the signed events in a batch of their
''' group, as GerenciadorMensageriaEvento.ProcessarEventos takes the checked types up to the send; the review dialog's edits;
''' exclusion by S-3000. Employer CNPJ 12345678000195 (its test certificate), competence 03/2024.
''' </summary>
Public Class MensageriaTests

    ' The employer and what every family reads: its company (also establishment and lotação 1), department 100 (lotação D100
    ' and establishment 98765432000110), rubric 10, job, schedule, address, the current month's payroll rows.
    Private Shared Function Programa() As ProgramaTeste
        ' The rows go in before Abrir opens the database; each test adds its own rows between this
        ' call and Abrir.
        Dim p As New ProgramaTeste
        ' One CNPJ serves as the company's and its establishment's, so the company is
        ' establishment and lotação 1; its CNAE, FPAS and CodTerc come back in Tabelas'
        ' evtTabEstab and evtTabLotacao.
        p.Inserir("Empresas", New With {.Empresa = 1, .Nome = "MATRIZ", .TpInscEmpr = 1, .NrInscEmpr = "12345678000195", .NatJuridica = "206-2", .InicioAtividade = #1/1/2000#,
                  .GrupoEsocial = 1, .Matriz = 1, .Simples = "1", .ClassificacaoTrib = "99", .TipoIdent = 1, .Identificacao = "12345678000195", .TpInscEstab = 1,
                  .NrInscEstab = "12345678000195", .TipoLotacaoTrib = "01", .CNAE = "6201501", .IndAcTrab = 2, .IndFAP = 1.5, .FPAS = "515", .CodTerc = "0115",
                  .TipoDesoneracao = 0, .TipoCooperativa = 0, .TipoConstrutora = 0, .TipoRegEletronico = 1})
        ' Revenues 1000 and 9000 are S-1280's dialog presets, the 10% being 1000 of their 10000
        ' total; DtPagtoFolha comes back as evtPgtos' dtPgto 2024-03-28.
        p.Inserir("EmpresaMesCorrente", New With {.Empresa = 1, .IndSubstPatronal = 2, .ReceitaSemBeneficio = 1000, .ReceitaComBeneficio = 9000, .DtPagtoFolha = #3/28/2024#})
        ' Department 100 shows up as lotação D100 and its Ident as a second establishment with
        ' CnaePrep 4120400 and AliqRat 3; Fpas 507 and CodTercs 0079 go to its lotação.
        p.Inserir("Departamentos", New With {.CodDepto = 100, .Departamento = "01", .Nome = "OBRA", .TipoTomador = 4, .TipoIdent = 2, .Ident = "98765432000110",
                  .TipoLotacaoTrib = "01", .CnaePrep = "4120400", .AliqRat = 3, .Fap = 1, .Fpas = "507", .CodTercs = "0079"})
        ' Rubric 10 is the one every payroll row uses; its NatRubrica 1003 and incidence code 11
        ' come back in evtTabRubrica.
        p.Inserir("Eventos", New With {.Codigo = 10, .Nome = "HORAS EXTRAS", .TipoRubrica = 1, .Tipo = 2, .Indice = 1.5, .NatRubrica = 1003, .FeriasNatRubrica = 0,
                  .CodIncidContrPrevid = "11", .CodIncidIrrf = "11", .CodIncidFgts = "11"})
        p.Inserir("Cargos", New With {.Cargo = 1, .Descricao = "ANALISTA", .CBO = "212405"})
        p.Inserir("Horarios", New With {.CodHorario = 1, .DescHorario = "COMERCIAL", .TipoJornada = 2})
        p.Inserir("Enderecos", New With {.EnderecoID = 1, .TipoLogradouro = "R", .Logradouro = "DAS FLORES", .PosicaoDeterminante = "10", .Bairro = "CENTRO",
                  .CEP = "01001000", .CodMunicipio = "3550308", .UF = "SP"})
        ' The ? is filled by the extra argument, as in every Executar of this class.
        p.Executar("UPDATE Monitor SET TipoCalculoFeito = ?", "F")
        Return p
    End Function

    ' An active employee (category 101, admitted 15/01/2024, matrícula id*10) with documents, address and vacation rows; mais
    ' sets other columns.
    Private Shared Sub Funcionario(p As ProgramaTeste, id As Integer, cpf As String, Optional mais As Object = Nothing)
        ' Matrícula is id*10, so employee 1 is 10 and employee 6 is 60 in the asserts; an empty
        ' NrReciboEsocial leaves the admission due, as employee 3's receipt shows by keeping it
        ' out of S-2200.
        p.Inserir("Funcionarios", New With {.FuncionarioID = id, .Empresa = 1, .Matricula = id * 10, .Nome = "FUNC " & id, .CategTrabalhadorEsocial = 101, .Atividade = 1,
                  .TipoSalario = 1, .CodDepto = 100, .CodCargo = 1, .Horario = 1, .Admissao = #1/15/2024#, .Nascimento = #5/5/1990#, .Sexo = 2, .Raca = 1, .EstCivil = 1,
                  .Instrucao = 9, .Nacionalidade = "10", .Vinculo = "10", .TipoAdmissao = "1", .RegimeJornada = 1, .HorasSemana = 44, .HorasMes = 220, .ContrExp = 0,
                  .ProrExp = 0, .TrabalhoParcial = 0, .NrReciboEsocial = "", .CodMovimentacao = "", .CodMotDeslig = ""})
        ' Every employee shares this PIS; the CPF argument is what the asserts use to tell
        ' employees apart.
        p.Inserir("FuncionarioDocumentos", New With {.FuncionarioID = id, .CPF = cpf, .PIS = "12345678919", .NomeMae = "MARIA", .CodMunicipioNascimento = "3550308",
                  .UFNaturalidade = "SP", .EstrangeiroPaisOrigem = "105"})
        p.Inserir("FuncionarioEndereco", New With {.FuncionarioID = id, .Empresa = 1, .Matricula = id * 10, .EnderecoID = 1})
        p.Inserir("FuncionarioFerias", New With {.FuncionarioID = id})
        If mais Is Nothing Then Return
        ' One UPDATE sets all of mais' properties, e.g. New With {.Admissao = d} gives "UPDATE
        ' Funcionarios SET Admissao = ? WHERE FuncionarioID = ?"; names and values come from the
        ' same property array, so they match the placeholders in order, with id last for the
        ' WHERE.
        Dim campos = mais.GetType().GetProperties()
        p.Executar($"UPDATE Funcionarios SET {String.Join(", ", campos.Select(Function(c) c.Name & " = ?"))} WHERE FuncionarioID = ?", campos.Select(Function(c) c.GetValue(mais)).Append(id).ToArray())
    End Sub

    ' An event of the employer sent before, in a processed batch: accepted with a receipt, refused without one; in a batch of
    ' status 1 (sent), not processed yet.
    Private Shared Sub Enviado(p As ProgramaTeste, tipo As EsocialTipoEvento, idRegistro As Integer, descricao As String, Optional competencia As String = Nothing,
                               Optional recibo As String = "1.1.0000000000000000042", Optional statusLote As Integer = 2)
        ' Each call adds its own batch; statusLote 2 is a processed batch, 1 one sent and awaiting
        ' processing.
        p.Inserir("EsocialMsgLotes", New With {.Ambiente = 1, .EmpregadorTipoInsc = 1, .EmpregadorNrInsc = "12345678", .ProtocoloEnvio = "1.1.202401.0000000000000000001", .Status = statusLote})
        ' MAX(Id) ties the event to the batch just inserted; a recibo of Nothing stores NULL,
        ' which in a processed batch reads as refused.
        p.Executar("INSERT INTO EsocialMsgEventos (IdEsocialMsgLote, Ambiente, IdEvento, CodEmpresa, TipoEvento, Competencia, IdRegistroWelralix, DescrRegistroWelralix," &
                   " DataHoraProcessamento, NrRecibo) SELECT MAX(Id), 1, 'ID1', 1, ?, ?, ?, ?, ?, ? FROM EsocialMsgLotes", CInt(tipo), competencia, idRegistro, descricao, #1/10/2024#, recibo)
    End Sub

    ' Runs caso on the program with union 1 (base month 3) and Opções' collective agreement of 05/03/2024 (in the competence)
    ' for these months' rubrics; Opções as they were afterwards.
    Private Shared Sub ComAcordo(caso As Action(Of ProgramaTeste), ParamArray meses() As (Mes As Integer, CodRubrica As Short))
        ' Opções is shared by every test, so the agreement settings are saved here and put back in
        ' Finally even when caso fails an assertion.
        Dim dissidio = Opções.Dissidio
        ' Each (Mes, CodRubrica) pair becomes one month entry, e.g. (1, 10) is January with rubric
        ' 10.
        Opções.Dissidio = New Opções.OpçõesDissidio With {.TemDissidio = True, .DtAcordoColetivo = #3/5/2024#,
            .Meses = meses.Select(Function(m) New Opções.OpçõesDissidioMes With {.Mes = m.Mes, .CodRubrica = m.CodRubrica}).ToList()}
        Try
            Using p = Programa()
                ' Union 1 has base month 3; an employee joins it with .Sindicato = 1.
                p.Inserir("Sindicatos", New With {.Codigo = 1, .Cnpj = "11222333000181", .DataBase = 3})
                caso(p)
            End Using
        Finally
            Opções.Dissidio = dissidio
        End Try
    End Sub

    ' Opens the database, picks the employer and takes its test certificate (stubs/EsocialWs/make-certs.sh) as the program's.
    Private Shared Sub Abrir(p As ProgramaTeste)
        ' The employer can be picked only once the database is open, and the certificate is set
        ' after that, before Gerar signs anything.
        p.Abrir()
        p.SelecionarEmpregador("12345678")
        Dim thumbprint = New X509Certificate2(Path.Combine(ProgramaTeste.Certificados.Value, "empregador.crt")).Thumbprint
        ' Both arguments get the employer's thumbprint, which makes
        ' GerenciadorCertificados.Empregador the certificate Tabelas checks the signatures
        ' against.
        GerenciadorCertificados.IniciarPorThumbprints(thumbprint, thumbprint)
    End Sub

    ' What GerenciadorMensageriaEvento.ProcessarEventos does for each checked type before sending: the pending records, the
    ' review dialog when personalised (its selected rows become the filter), the generator (S-3000's when excluding).
    ' Returns the batches, their events signed.
    Private Shared Function Gerar(tipos As EsocialTipoEvento(), Optional exclusao As Boolean = False, Optional personalizado As Boolean = False) As List(Of XElement)
        Dim lotes As New List(Of XElement)
        For Each tipo In tipos
            ' A new guia per type keeps each type's records, filter and batches apart.
            Dim guia As New GuiaMensageriaEvento(MyApp.EmpregadorSelecionado)
            guia.NovoEvento(tipo)
            FiltroXml.FiltrarEvento(guia, exclusao, False, personalizado)
            ' S-1299 never takes a review answer here, so queued review answers go to the other
            ' types in the order of tipos.
            If personalizado AndAlso tipo <> EsocialTipoEvento.S1299 Then
                ' The next queued action answers the dialog, and it must close with OK.
                Assert.True(New FiltroPersonalizavelForm().ExibirDialogo(guia))
                ' Only the rows left selected reach the generator.
                guia.Filtro = guia.FiltroPersonalizavel.Where(Function(item) item.Selecionado).Cast(Of ItemFiltro).ToList()
            End If
            ' When excluding, S-3000's generator runs over the records found for the type, which
            ' is how its events cite that type's receipts.
            eSocial.Eventos.ObterObjetoCriacaoXml(If(exclusao, EsocialTipoEvento.S3000, tipo), True).GerarXml(guia)
            Dim campoLote = GetType(LoteEventos).GetField("_lote", BindingFlags.NonPublic Or BindingFlags.Instance)
            ' GerenciadorLote stays Nothing when a type has nothing to send, so the If gives an
            ' empty list and the type adds no batch; each batch's private document is serialized
            ' and its root kept.
            lotes.AddRange(If(guia.GerenciadorLote?.Lotes, New List(Of LoteEventos)).Select(Function(l) Xml.SerializeToXDoc(campoLote.GetValue(l)).Root))
        Next
        Return lotes
    End Function

    ' Per event of that name (evtXxx), its batch's group and the values of the fields given, e.g. "2 11144477735 2024-01-15";
    ' a field is the first element of that name or a path of names ("ideEstab/nrInsc").
    Private Shared Function Textos(lotes As List(Of XElement), nome As String, ParamArray campos() As String) As IEnumerable(Of String)
        ' The grupo attribute of the batch's first child starts each line, e.g. evtAdmissao in
        ' group 2 with cpfTrab and dtAdm gives "2 11144477735 2024-01-15"; a field not found gives
        ' Nothing, which String.Join writes as empty, hence trailing spaces such as "2 2024-02-05
        ' ".
        Return lotes.SelectMany(Function(l) l.Descendants().Where(Function(d) d.Name.LocalName = nome).Select(
            Function(e) String.Join(" ", {l.Elements().First().Attribute("grupo").Value}.Concat(campos.Select(Function(c) Valor(e, c))))))
    End Function

    Private Shared Function Valor(e As XElement, caminho As String) As String
        ' Each part of the path searches all descendants of the previous match, not only its
        ' children, and takes the first in document order.
        For Each nome In caminho.Split("/"c)
            ' Once a part finds nothing, e is Nothing and ?. keeps it so for the rest of the path.
            e = e?.Descendants().FirstOrDefault(Function(d) d.Name.LocalName = nome)
        Next
        Return e?.Value
    End Function

    <Fact>
    Public Sub Tabelas_S1000_S1005_S1010_S1020()
        Using p = Programa()
            ' Department 200 has no employee: neither an establishment nor a lotação to send.
            p.Inserir("Departamentos", New With {.CodDepto = 200, .Departamento = "02", .Nome = "VAZIO", .TipoTomador = 4, .TipoIdent = 2, .Ident = "11222333000181", .TipoLotacaoTrib = "01"})
            Funcionario(p, 1, "11144477735")
            Abrir(p)
            Dim lotes = Gerar({EsocialTipoEvento.S1000, EsocialTipoEvento.S1005, EsocialTipoEvento.S1010, EsocialTipoEvento.S1020})

            ' nrInsc carries the eight digits that pick the employer; iniValid is 2018-01.
            Assert.Equal({"1 12345678 2018-01 99 1"}, Textos(lotes, "evtInfoEmpregador", "nrInsc", "iniValid", "classTrib", "indOptRegEletron"))
            ' The company's establishment and department 100's, in that order; department 200's is
            ' absent.
            Assert.Equal({"1 12345678000195 2018-01 6201501 2", "1 98765432000110 2018-01 4120400 3"}, Textos(lotes, "evtTabEstab", "ideEstab/nrInsc", "iniValid", "cnaePrep", "aliqRat"))
            Assert.Equal({"1 10 HORAS EXTRAS 1003 11"}, Textos(lotes, "evtTabRubrica", "codRubr", "dscRubr", "natRubr", "codIncCP"))
            ' Lotação 1 is the company's, D100 department 100's.
            Assert.Equal({"1 1 515 0115", "1 D100 507 0079"}, Textos(lotes, "evtTabLotacao", "codLotacao", "fpas", "codTercs"))

            ' Each event is signed alone with the employer's certificate.
            For Each evento In lotes.SelectMany(Function(l) l.Descendants().Where(Function(d) d.Name.LocalName = "evento"))
                ' PreserveWhitespace and DisableFormatting keep the event's text as it was signed;
                ' reformatting it would change the digest and fail the check.
                Dim doc As New XmlDocument With {.PreserveWhitespace = True}
                ' Each evento wraps a single element, the event's own document carrying its
                ' Signature.
                doc.LoadXml(evento.Elements().Single().ToString(SaveOptions.DisableFormatting))
                Dim assinatura As New SignedXml(doc)
                assinatura.LoadXml(CType(doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)(0), XmlElement))
                ' True is verifySignatureOnly: the signature is checked with the certificate's
                ' key, without validating its chain.
                Assert.True(assinatura.CheckSignature(GerenciadorCertificados.Empregador.Certificate, True))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub CadastroDoTrabalhador_S2190_S2200_S2205_S2206_S2300_S2306()
        ' Opções as a user leaves them with an agreement date: effect date from the table, the dialog's preset 01/01.
        Dim dissidio = Opções.Dissidio, dtEfeito = Opções.DtEfeito
        ' Only the agreement date is set; TemDissidio keeps its default.
        Opções.Dissidio = New Opções.OpçõesDissidio With {.DtAcordoColetivo = #2/10/2024#}
        Opções.DtEfeito = #1/1/2024#
        Try
            Using p = Programa()
                Funcionario(p, 1, "11144477735")
                ' The lançamento of 3500 is employee 1's fixed salary in S-2200 and S-2206.
                p.Inserir("FuncionarioLancamentos", New With {.FuncionarioID = 1, .Codigo = 1, .Valor = 3500, .DataCalculo = #3/1/2024#})
                ' Category 901 sends employee 2 to S-2300 and S-2306 instead of S-2200 and S-2206,
                ' while S-2205 still lists it.
                Funcionario(p, 2, "52998224725", New With {.CategTrabalhadorEsocial = 901, .TipoSalario = 4, .Vinculo = "90", .Admissao = #2/1/2024#})
                ' The internship row comes back as natEstagio, cnpjInstEnsino and the
                ' institution's name in S-2306.
                p.Inserir("FuncionarioEstagiario", New With {.FuncionarioID = 2, .InstEnsinoEnderecoId = 1, .AgntIntegEnderecoId = 0, .NatEstagio = "O", .NivEstagio = 2,
                          .AreaAtuacao = "TI", .NrApolice = "A1", .CnpjInstEnsino = "11222333000181", .NomeInstEnsino = "FACULDADE", .CpfSupervisor = "11144477735",
                          .NomeSupervisor = "ANA", .VlrBolsa = 1200, .DtPrevTermino = #1/31/2025#})
                ' Admission registered on the eSocial outside the program: no S-2200.
                Funcionario(p, 3, "39053344705", New With {.NrReciboEsocial = "1.2.3"})
                ' Admitted in three days: preliminary registration, and no change events yet.
                Funcionario(p, 6, "86288366757", New With {.Admissao = Today.AddDays(3)})
                Abrir(p)
                Dim lotes = Gerar({EsocialTipoEvento.S2190, EsocialTipoEvento.S2200, EsocialTipoEvento.S2205, EsocialTipoEvento.S2206, EsocialTipoEvento.S2300, EsocialTipoEvento.S2306})

                ' Dates built from Today keep the expectation true on any day; matrícula 60 is
                ' employee 6.
                Assert.Equal({$"2 86288366757 {Today.AddDays(3):yyyy-MM-dd} 60 101"}, Textos(lotes, "evtAdmPrelim", "cpfTrab", "dtAdm", "matricula", "codCateg"))
                ' The preliminary registration has no receipt yet, so the admission is due as well.
                Assert.Equal({"2 11144477735 FUNC 1 2024-01-15 10 101 3500 ANALISTA 212405 SP", $"2 86288366757 FUNC 6 {Today.AddDays(3):yyyy-MM-dd} 60 101 0 ANALISTA 212405 SP"},
                             Textos(lotes, "evtAdmissao", "cpfTrab", "nmTrab", "dtAdm", "matricula", "codCateg", "vrSalFx", "nmCargo", "CBOCargo", "uf"))
                Assert.Equal({"2 11144477735 FUNC 1", "2 52998224725 FUNC 2", "2 39053344705 FUNC 3"}, Textos(lotes, "evtAltCadastral", "cpfTrab", "nmTrab"))
                ' No union, so no dissídio month in the table: no effect date.
                Assert.Equal({$"2 11144477735 10 {Today:yyyy-MM-dd} 3500 ", $"2 39053344705 30 {Today:yyyy-MM-dd} 0 "}, Textos(lotes, "evtAltContratual", "cpfTrab", "matricula", "dtAlteracao", "vrSalFx", "dtEf"))
                Assert.Equal({"2 52998224725 901 2024-02-01 O 11222333000181"}, Textos(lotes, "evtTSVInicio", "cpfTrab", "codCateg", "dtInicio", "natEstagio", "cnpjInstEnsino"))
                Assert.Equal({"2 52998224725 901 FACULDADE"}, Textos(lotes, "evtTSVAltContr", "cpfTrab", "codCateg", "nmRazao"))
            End Using
        Finally
            Opções.Dissidio = dissidio
            Opções.DtEfeito = dtEfeito
        End Try
    End Sub

    <Fact>
    Public Sub Sst_S2210_S2220_S2240()
        Using p = Programa()
            Funcionario(p, 1, "11144477735")
            ' One professional is the CAT's issuer, the ASO's doctor and the risk register's
            ' responsible, whose CPF is read back.
            p.Inserir("SstProfissionais", New With {.Id = 1, .Nome = "DR HOUSE", .Cpf = "11144477735", .NrOc = "12345", .UfOc = "SP", .IdeOc = 1})
            ' The accident of 2020 is before the employer's SST start (13/10/2021).
            For Each acidente In {#5/5/2020#, #2/10/2024#}
                ' Two CATs alike but for the date; only the 2024 one is expected.
                p.Inserir("SstCat", New With {.FuncionarioID = 1, .DtAcidente = acidente, .HoraAcidente = 930, .TpAcidente = 1, .TpCat = 1, .IniciativaCat = 1, .TpLocalAcidente = 1,
                          .Lateralidade = 1, .CodSituacaoGeradora = 200004300, .CodParteAtingida = 755010000, .CodAgenteCausador = 302010200, .NaturezaLesao = 702010000,
                          .DtAtendimento = acidente, .HoraAtendimento = 1000, .DuracaoTratamento = 5, .IdEnderecoAcidente = 1, .IdProfissionalEmitente = 1, .CodCid = "S610"})
            Next
            p.Inserir("SstMonitSaude", New With {.FuncionarioID = 1, .DtAso = #1/10/2024#, .TpExameOcupacional = 0, .ResultadoAso = 1, .IdProfissionalEmitente = 1, .IdProfissionalResponsavel = 1})
            ' Procedure 295 comes out padded to four digits, 0295.
            p.Inserir("SstMonitSaudeExames", New With {.IdMonitSaude = 1, .DtExame = #1/10/2024#, .ProcedimentoRealizado = 295, .OrdemExame = 1, .IndResultado = 1})
            p.Inserir("SstExpRisco", New With {.FuncionarioID = 1, .DtInicioCondicao = #1/15/2024#, .TpAmbiente = 1, .DescSetor = "TI", .DescAtividadesDesempenhadas = "PROGRAMAR"})
            p.Inserir("SstExpRiscoAgNoc", New With {.IdExpRisco = 1, .CodAgenteNocivo = "09.01.001", .TpAvaliacao = 2})
            p.Inserir("SstExpRiscoRespReg", New With {.IdExpRisco = 1, .IdProfissionalRespRegAmb = 1})
            Abrir(p)
            Dim lotes = Gerar({EsocialTipoEvento.S2210, EsocialTipoEvento.S2220, EsocialTipoEvento.S2240})

            ' Only the 2024 accident, dtAcid 2024-02-10.
            Assert.Equal({"2 11144477735 10 2024-02-10 1530 200004300 S610 DR HOUSE"}, Textos(lotes, "evtCAT", "cpfTrab", "matricula", "dtAcid", "hrAcid", "codSitGeradora", "codCID", "nmEmit"))
            Assert.Equal({"2 11144477735 2024-01-10 1 0295 DR HOUSE"}, Textos(lotes, "evtMonit", "cpfTrab", "dtAso", "resAso", "procRealizado", "nmMed"))
            Assert.Equal({"2 11144477735 2024-01-15 TI 09.01.001 11144477735"}, Textos(lotes, "evtExpRisco", "cpfTrab", "dtIniCondicao", "dscSetor", "codAgNoc", "respReg/cpfResp"))
        End Using
    End Sub

    <Fact>
    Public Sub AfastamentoEDesligamento_S2230_S2298_S2299_S2399()
        Using p = Programa()
            ' Leaves: one before the eSocial start (01/03/2018), not sent; one in 2024, start and end.
            Funcionario(p, 1, "11144477735", New With {.Admissao = #3/1/2015#})
            p.Inserir("HistAfastamentos", New With {.FuncionarioID = 1, .Data = #6/1/2017#, .DataRetorno = #6/10/2017#, .codMotAfast = "01"})
            p.Inserir("HistAfastamentos", New With {.FuncionarioID = 1, .Data = #2/5/2024#, .DataRetorno = #2/20/2024#, .codMotAfast = "01"})
            ' A leave whose start was sent and accepted: only its end now.
            Funcionario(p, 7, "45317828791")
            p.Inserir("HistAfastamentos", New With {.FuncionarioID = 7, .Data = #1/20/2024#, .DataRetorno = #3/5/2024#, .codMotAfast = "03"})
            ' The start was accepted: a processed batch with a receipt.
            Enviado(p, EsocialTipoEvento.S2230, 7, "Funcionário: [001] 000070-FUNC 7 [Ini='20/01/2024']")
            ' Reintegration on 05/03/2024 gives S-2298 with matrícula 40.
            Funcionario(p, 4, "87748248800", New With {.Admissao = #6/1/2020#, .DtReintegracao = #3/5/2024#, .TipoAdmissao = "5"})
            ' Terminations in the competence (rescission payroll of employee 3) and one in February, not due now.
            Funcionario(p, 3, "39053344705", New With {.Atividade = 3, .DataRescisao = #3/10/2024#, .CodMotDeslig = "02"})
            ' The rescission row (TipoFolha 6) gives the termination's rubric 10 of 1000 under
            ' lotação D100.
            p.Inserir("HistFolha", New With {.FuncionarioID = 3, .DataCalculo = #3/10/2024#, .TipoFolha = 6, .Codigo = 10, .Valor = 1000, .Unidades = 10})
            Funcionario(p, 8, "29537914806", New With {.Atividade = 3, .DataRescisao = #2/10/2024#, .CodMotDeslig = "02"})
            ' Category 701 makes employee 5's end an S-2399, not an S-2299.
            Funcionario(p, 5, "71428793860", New With {.CategTrabalhadorEsocial = 701, .TipoSalario = 5, .Atividade = 3, .DataRescisao = #3/20/2024#})
            ' A termination sent and not processed yet: not sent again.
            Funcionario(p, 9, "12345678909", New With {.Atividade = 3, .DataRescisao = #3/15/2024#, .CodMotDeslig = "02"})
            p.Inserir("HistFolha", New With {.FuncionarioID = 9, .DataCalculo = #3/15/2024#, .TipoFolha = 6, .Codigo = 10, .Valor = 800, .Unidades = 8})
            ' Status 1 and no receipt make this S-2299 pending, which keeps employee 9 out of the
            ' new batch.
            Enviado(p, EsocialTipoEvento.S2299, 9, "Funcionário: [001] 000090-FUNC 9", recibo:=Nothing, statusLote:=1)
            Abrir(p)
            Dim lotes = Gerar({EsocialTipoEvento.S2230, EsocialTipoEvento.S2298, EsocialTipoEvento.S2299, EsocialTipoEvento.S2399})

            ' Employee 7's line has empty dtIniAfast and codMotAfast, hence three spaces before
            ' the end date; the 2017 leave does not appear.
            Assert.Equal({"2 11144477735 2024-02-05 01 2024-02-20", "2 45317828791   2024-03-05"}, Textos(lotes, "evtAfastTemp", "cpfTrab", "dtIniAfast", "codMotAfast", "dtTermAfast"))
            Assert.Equal({"2 87748248800 40 2024-03-05"}, Textos(lotes, "evtReintegr", "cpfTrab", "matricula", "dtEfetRetorno"))
            ' Only employee 3: employee 8 ended in February and employee 9's termination is
            ' pending.
            Assert.Equal({"2 39053344705 30 02 2024-03-10 10 1000 D100"}, Textos(lotes, "evtDeslig", "cpfTrab", "matricula", "mtvDeslig", "dtDeslig", "codRubr", "vrRubr", "codLotacao"))
            Assert.Equal({"2 71428793860 701 2024-03-20"}, Textos(lotes, "evtTSVTermino", "cpfTrab", "codCateg", "dtTerm"))
        End Using

        ' A collective agreement in the month for rubric 10 in January (union month 3): the terminated employee's rubric 10
        ' also goes to an agreement statement.
        ComAcordo(Sub(p)
                      Funcionario(p, 3, "39053344705", New With {.Atividade = 3, .DataRescisao = #3/10/2024#, .CodMotDeslig = "02", .Sindicato = 1})
                      p.Inserir("HistFolha", New With {.FuncionarioID = 3, .DataCalculo = #3/10/2024#, .TipoFolha = 6, .Codigo = 10, .Valor = 1000, .Unidades = 10})
                      Abrir(p)
                      Dim lotes = Gerar({EsocialTipoEvento.S2299})

                      ' The date is Opções' 05/03/2024; rubric and value come from the rescission
                      ' row.
                      Assert.Equal({"2 2024-03-05 A 10 1000"}, Textos(lotes, "ideADC", "dtAcConv", "tpAcConv", "codRubr", "vrRubr"))
                  End Sub, (1, 10))
    End Sub

    <Fact>
    Public Sub RemuneracaoEPagamentos_S1200_S1210_S1280()
        Using p = Programa()
            Funcionario(p, 1, "11144477735")
            ' Rubric 10, value 500, 10 units, department 100: lotação D100 in evtRemun.
            p.Inserir("FuncionarioFolha", New With {.FuncionarioID = 1, .Codigo = 10, .Valor = 500, .Unidades = 10, .CodDepto = 100})
            ' No payroll: neither remuneration nor payment.
            Funcionario(p, 2, "52998224725")
            ' Payroll relief on the company makes S-1280 ask for its revenues.
            p.Executar("UPDATE Empresas SET TipoDesoneracao = 1")
            Abrir(p)
            ' S-1280 asks for the revenues with and without payroll relief (10% preset from the month's row); the user types 3000.
            Dim receitas As String = Nothing
            p.Respostas.Enqueue(Sub(f)
                                    Dim dialogo = DirectCast(f, S1280Personalizado)
                                    receitas = $"{dialogo.txtReceitaNaoDesonerada.Text} {dialogo.txtReceitaDesonerada.Text} {dialogo.txtPercRedContrib.Text}"
                                    dialogo.txtReceitaNaoDesonerada.Text = "3000"
                                    dialogo.btnOK.PerformClick()
                                End Sub)
            Dim lotes = Gerar({EsocialTipoEvento.S1200, EsocialTipoEvento.S1210, EsocialTipoEvento.S1280})

            ' Employee 2, with no payroll, gets no line.
            Assert.Equal({"3 11144477735 1 2024-03 D100 10 10 500"}, Textos(lotes, "evtRemun", "cpfTrab", "indApuracao", "perApur", "codLotacao", "matricula", "codRubr", "vrRubr"))
            Assert.Equal({"3 11144477735 2024-03 2024-03-28 1 2024-03"}, Textos(lotes, "evtPgtos", "cpfBenef", "perApur", "dtPgto", "tpPgto", "perRef"))
            ' Presets 1000 and 9000 from the month's row and 10%, i.e. 1000 of the 10000 total,
            ' shown with group separators and two decimals.
            Assert.Equal("1,000.00 9,000.00 10.00", receitas)
            ' With 3000 typed the share is 3000 of 12000, so 25; indSubstPatr 2 comes from
            ' IndSubstPatronal.
            Assert.Equal({"3 2024-03 2 25"}, Textos(lotes, "evtInfoComplPer", "perApur", "indSubstPatr", "percRedContrib"))
        End Using

        ' An IRRF dependant, and a vacation slip paid in the month beside the payroll: a deduction for each.
        Using p = Programa()
            Funcionario(p, 1, "11144477735")
            p.Inserir("FuncionarioFolha", New With {.FuncionarioID = 1, .Codigo = 10, .Valor = 500, .Unidades = 10, .CodDepto = 100})
            ' Paid on 04/03/2024 for 06/03 to 25/03, inside the competence.
            p.Executar("UPDATE FuncionarioFerias SET UltPerFerPagto = ?, UltPerFerIni = ?, UltPerFerFim = ? WHERE FuncionarioID = 1", #3/4/2024#, #3/6/2024#, #3/25/2024#)
            p.Inserir("HistFolha", New With {.FuncionarioID = 1, .DataCalculo = #3/1/2024#, .TipoFolha = 7, .Codigo = 10, .Valor = 300, .Unidades = 0})
            p.Inserir("FuncionarioDependentes", New With {.FuncionarioID = 1, .Tipo = 3, .TipoIdent = 1, .Identificacao = "98765432100", .Nome = "FILHO", .Nascimento = #1/1/2015#, .DependIRRF = True})
            ' The table's dependant deduction, repeated in each deduction below.
            p.Executar("UPDATE Monitor SET DedDepTab1 = ?", 189.59D)
            Abrir(p)
            Dim lotes = Gerar({EsocialTipoEvento.S1210})

            ' Two deductions, one per kind of income (tpRend 11 and 13), each 189.59 for the same
            ' dependant.
            Assert.Equal({"3 11 98765432100 189.59", "3 13 98765432100 189.59"}, Textos(lotes, "dedDepen", "tpRend", "cpfDep", "vlrDedDep"))
        End Using

        ' Cash regime: February's payroll, paid on 05/03, carries February's health plan, the dependant's share included.
        Using p = Programa()
            p.Executar("UPDATE Empresas SET RegCaixa = 1")
            ' Cash regime: February's payroll is paid on 05/03/2024, inside the competence.
            p.Executar("UPDATE EmpresaMesCorrente SET DtPagtoFolhaAnterior = ?", #3/5/2024#)
            p.Executar("INSERT INTO BenMonitor (Versao) VALUES ('1010')")
            ' Rubric 20 is the health-plan discount on February's payroll row.
            p.Inserir("Eventos", New With {.Codigo = 20, .Nome = "PLANO DE SAUDE", .TipoRubrica = 2, .NatRubrica = 9219, .FeriasNatRubrica = 0})
            Funcionario(p, 1, "11144477735")
            p.Inserir("HistFolha", New With {.FuncionarioID = 1, .DataCalculo = #2/1/2024#, .TipoFolha = 1, .Codigo = 20, .Valor = 300, .Unidades = 0})
            p.Inserir("FuncionarioDependentes", New With {.FuncionarioID = 1, .Tipo = 3, .TipoIdent = 1, .Identificacao = "98765432100", .Nome = "FILHO", .Nascimento = #1/1/2015#, .DependAssMed = True})
            p.Inserir("BenTabFornecedores", New With {.CodFornecedor = 1, .CNPJ = "11222333000181", .CodANS = "123456"})
            p.Inserir("BenSeguradoraPlanos", New With {.SeguradoraPlanoID = 1, .CodFornecedor = 1})
            ' Two months of plan history, February 200/100 and March 200/150.
            For Each h In {(#2/1/2024#, 200, 100), (#3/1/2024#, 200, 150)}
                p.Inserir("BenHistAssMed", New With {.FuncionarioID = 1, .Competencia = h.Item1, .SeguradoraPlanoID = 1, .ValorTitular = h.Item2, .ValorDependente = h.Item3, .NrDependentes = 0, .FuncionarioDependenteID = 1})
            Next
            Abrir(p)
            Dim lotes = Gerar({EsocialTipoEvento.S1210})

            ' Holder 200 and dependant 100: February's row, not March's 150.
            Assert.Equal({"3 200 98765432100 100"}, Textos(lotes, "planSaude", "vlrSaudeTit", "cpfDep", "vlrSaudeDep"))
        End Using

        ' A collective agreement in the month for rubric 10 in January and rubric 11 in February (union month 3): the
        ' employee's rubric 10 goes to January's earlier period; February has none.
        ComAcordo(Sub(p)
                      Funcionario(p, 1, "11144477735", New With {.Sindicato = 1})
                      p.Inserir("FuncionarioFolha", New With {.FuncionarioID = 1, .Codigo = 10, .Valor = 500, .Unidades = 10, .CodDepto = 100})
                      Abrir(p)
                      Dim lotes = Gerar({EsocialTipoEvento.S1200})

                      ' perRef 2024-01 is entry (1, 10); February's rubric 11 has no payroll row,
                      ' so there is no second line.
                      Assert.Equal({"3 2024-03-05 2024-01 10 500"}, Textos(lotes, "ideADC", "dtAcConv", "perRef", "codRubr", "vrRubr"))
                  End Sub, (1, 10), (2, 11))
    End Sub

    <Fact>
    Public Sub ReaberturaEFechamento_S1298_S1299()
        Using p = Programa()
            ' Remuneration of 03/2024 accepted: the closing dialog comes with evtRemun ticked; the user ticks the payments.
            Enviado(p, EsocialTipoEvento.S1200, 1, "Funcionário: [001] 000010-FUNC 1", "2024-03")
            Abrir(p)
            p.Respostas.Enqueue(Sub(f)
                                    Dim dialogo = DirectCast(f, S1299Personalizado_vS1)
                                    Assert.Equal({True, False}, {dialogo.chkEvtRemun.Checked, dialogo.chkEvtPgtos.Checked})
                                    dialogo.chkEvtPgtos.Checked = True
                                    dialogo.btnOK.PerformClick()
                                End Sub)
            ' One answer is queued, taken by S-1299's closing dialog.
            Dim lotes = Gerar({EsocialTipoEvento.S1298, EsocialTipoEvento.S1299})

            ' Reopening the 2024-03 period of the eight-digit inscription.
            Assert.Equal({"3 1 2024-03 12345678"}, Textos(lotes, "evtReabreEvPer", "indApuracao", "perApur", "nrInsc"))
            ' In order: remuneration S, payments S (ticked), production N, complementary
            ' information N, naoValid S.
            Assert.Equal({"3 2024-03 S S N N S"}, Textos(lotes, "evtFechaEvPer", "perApur", "evtRemun", "evtPgtos", "evtComProd", "evtInfoComplPer", "naoValid"))
        End Using
    End Sub

    <Fact>
    Public Sub Exclusao_S3000DoEventoAceito()
        Using p = Programa()
            Funcionario(p, 1, "11144477735")
            Funcionario(p, 2, "52998224725")
            ' Employee 1's remuneration of 03/2024 was accepted; employee 2 has none to exclude.
            Enviado(p, EsocialTipoEvento.S1200, 1, "Funcionário: [001] 000010-FUNC 1", "2024-03", "1.1.0000000000000000777")
            Abrir(p)
            Dim lotes = Gerar({EsocialTipoEvento.S1200}, exclusao:=True)

            ' One exclusion, for employee 1 only, citing the type, its receipt and period.
            Assert.Equal({"3 S-1200 1.1.0000000000000000777 11144477735 1 2024-03"}, Textos(lotes, "evtExclusao", "tpEvento", "nrRecEvt", "cpfTrab", "indApuracao", "perApur"))
        End Using
    End Sub

    <Fact>
    Public Sub EnviadoSemAlteracao_NaoEOferecidoDeNovo()
        Using p = Programa()
            ' Rubric 10: accepted, unchanged since (history = current). 11: accepted, changed since. 12: never sent. 13: refused.
            p.Executar("UPDATE Eventos SET DtAlteracao = ? WHERE Codigo = 10", #1/5/2024#)
            For Each codigo In {11, 12, 13}
                p.Inserir("Eventos", New With {.Codigo = codigo, .Nome = "RUBRICA " & codigo, .TipoRubrica = 1, .NatRubrica = 1000, .FeriasNatRubrica = 0, .DtAlteracao = #3/2/2024#})
            Next
            p.Inserir("EventosHistoria", New With {.Codigo = 10, .DtAlteracao = #1/5/2024#, .Nome = "HORAS EXTRAS", .TipoRubrica = 1, .NatRubrica = 1003, .CodIncidContrPrevid = "11", .CodIncidIrrf = "11", .CodIncidFgts = "11"})
            ' Rubric 11's history keeps the old name under its new change date.
            p.Inserir("EventosHistoria", New With {.Codigo = 11, .DtAlteracao = #3/2/2024#, .Nome = "RUBRICA ANTIGA", .TipoRubrica = 1, .NatRubrica = 1000})
            Enviado(p, EsocialTipoEvento.S1010, 10, "Rubrica: 010-HORAS EXTRAS [Tabela='Geral', IniValid='2018-01', Operação='Inclusão']")
            Enviado(p, EsocialTipoEvento.S1010, 11, "Rubrica: 011-RUBRICA 11 [Tabela='Geral', IniValid='2024-03', Operação='Inclusão']")
            ' A NULL receipt in a processed batch reads as refused, so rubric 13 is offered again.
            Enviado(p, EsocialTipoEvento.S1010, 13, "Rubrica: 013-RUBRICA 13 [Tabela='Geral', IniValid='2018-01', Operação='Inclusão']", recibo:=Nothing)
            Abrir(p)
            Dim lotes = Gerar({EsocialTipoEvento.S1010})

            ' Rubric 10 is not offered; the others start validity at the competence, 2024-03.
            Assert.Equal({"1 11 RUBRICA 11 2024-03", "1 12 RUBRICA 12 2024-03", "1 13 RUBRICA 13 2024-03"}, Textos(lotes, "evtTabRubrica", "codRubr", "dscRubr", "iniValid"))
        End Using
    End Sub

    <Fact>
    Public Sub Janela_ListaOsTiposPorFiltroVersaoEModo()
        Using p = Programa()
            p.Abrir()
            p.SelecionarEmpregador("12345678")
            Dim janela = Application.OpenForms.OfType(Of ChdMensageria).Single()
            ' Each group becomes its name, a colon and its types, a greyed one followed by "-",
            ' e.g. "EvtGrupo3: S1200 S1210 S1260- ...".
            Dim lista = Function() janela.trvEventos.Nodes.Cast(Of TreeNode).Select(Function(g) $"{g.Name}:{String.Concat(g.Nodes.Cast(Of TreeNode).Select(Function(n) $" {n.Name}{If(n.ForeColor = SystemColors.GrayText, "-", "")}"))}")

            ' Personalised, S-1.3 (the annual routine only in December, version 2.5 no longer): types without an S-1.3 generator greyed.
            Assert.Equal({"Personalizado", "Rotina diária", "Rotina mensal", "S-1.3"}, janela.cboFiltro.Items.Cast(Of String).Concat(janela.cboVersao.Items.Cast(Of String)))
            Assert.Equal({"Todos:", "EvtGrupo1: S1000 S1005 S1010 S1020", "EvtGrupo2: S2190 S2200 S2205 S2206 S2210 S2220 S2230 S2231- S2240 S2298 S2299 S2300 S2306 S2399",
                          "EvtGrupo3: S1200 S1210 S1260- S1270- S1280 S1298 S1299"}, lista())
            Dim cinza = janela.trvEventos.Nodes("EvtGrupo2").Nodes("S2231")
            cinza.Checked = True
            ' A greyed type refuses the check.
            Assert.False(cinza.Checked)
            ' The user picks the monthly routine: periodic events only.
            janela.cboFiltro.SelectedIndex = 2
            Assert.Equal({"EvtGrupo3: S1200 S1210 S1260- S1270- S1280 S1298 S1299"}, lista())
            ' Exclusion (S-3000), personalised: no table events, no reopening or closing.
            janela.optExcluir.Checked = True
            ' Index 0 is Personalizado, now under exclusion.
            janela.cboFiltro.SelectedIndex = 0
            ' Group 1 and S-1298/S-1299 drop out; the greyed types stay.
            Assert.Equal({"EvtGrupo2: S2190 S2200 S2205 S2206 S2210 S2220 S2230 S2231- S2240 S2298 S2299 S2300 S2306 S2399", "EvtGrupo3: S1200 S1210 S1260- S1270- S1280"}, lista())
        End Using
    End Sub

    ' Answers the review dialog: keeps its rows as shown (cells' formatted values), makes the user's edits (row, column,
    ' value) in the grid and presses OK.
    Private Shared Function Revisar(linhas As List(Of String), ParamArray edicoes() As (Linha As Integer, Coluna As String, Valor As Object)) As Action(Of Form)
        ' The action is queued and runs when the review dialog opens; rows are recorded before any
        ' edit, so linhas shows what was offered, each row its cells' formatted values joined by
        ' "|".
        Return Sub(f)
                   Dim dialogo = DirectCast(f, FiltroPersonalizavelForm)
                   linhas.AddRange(dialogo.dgvFiltro.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.FormattedValue))))
                   For Each edicao In edicoes
                       ' Cells are addressed by row index and column name, and Value is set
                       ' directly.
                       dialogo.dgvFiltro.Rows(edicao.Linha).Cells(edicao.Coluna).Value = edicao.Valor
                   Next
                   ' OK keeps the edits, and Gerar's ExibirDialogo then returns True.
                   dialogo.btnOK.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub EnvioPersonalizado_AsEdicoesDaRevisaoChegamAosEventos()
        Using p = Programa()
            Funcionario(p, 1, "11144477735")
            p.Inserir("HistAfastamentos", New With {.FuncionarioID = 1, .Data = #2/5/2024#, .DataRetorno = #2/20/2024#, .codMotAfast = "01"})
            ' Rubric 10 accepted and unchanged: listed, not selected.
            p.Inserir("EventosHistoria", New With {.Codigo = 10, .Nome = "HORAS EXTRAS", .TipoRubrica = 1, .NatRubrica = 1003, .CodIncidContrPrevid = "11", .CodIncidIrrf = "11", .CodIncidFgts = "11"})
            Enviado(p, EsocialTipoEvento.S1010, 10, "Rubrica: 010-HORAS EXTRAS [Tabela='Geral', IniValid='2018-01', Operação='Inclusão']")
            Abrir(p)
            Dim linhas As New List(Of String)
            ' The three answers are taken in the order of tipos below: S-1010, S-2200, S-2230; row
            ' 0 of S-1010 is selected and turned into an alteration valid from 2024-02.
            p.Respostas.Enqueue(Revisar(linhas, (0, "Selecionado", True), (0, "TipoOperacao", XmlTipoOperacaoEvento.Alteração), (0, "TabIniValid", "2024-02")))
            ' A rectification of the given receipt, which gives indRetif 2.
            p.Respostas.Enqueue(Revisar(linhas, (0, "Retificacao", True), (0, "NrReciboEvento", "1.2.0000000000000000999"), (0, "OrigemRecibo", EsocialTipoEvento.S2200)))
            ' SemData leaves the leave with no end date, so dtTermAfast is empty.
            p.Respostas.Enqueue(Revisar(linhas, (0, "DataFimAfastamento", DataAfastamentoOpcao.SemData)))
            Dim lotes = Gerar({EsocialTipoEvento.S1010, EsocialTipoEvento.S2200, EsocialTipoEvento.S2230}, personalizado:=True)

            ' As offered: rubric 10 unselected as an inclusion from 2024-03; the admission and the
            ' leave selected.
            Assert.Equal({"False|Eventos|Rubrica: 010-HORAS EXTRAS [Tabela='Geral', IniValid='2024-03', Operação='Inclusão']|2024-03|Inclusão|Geral",
                          "True|Funcionários|[001] 000010-FUNC 1|||False", "True|Funcionários|[001] 000010-FUNC 1 [Ini='05/02/2024', Fim='20/02/2024']|05/02/2024|20/02/2024||False"}, linhas)
            ' alteracao/iniValid reads the validity start inside the alteration block, the edited
            ' 2024-02.
            Assert.Equal({"1 10 2024-02 HORAS EXTRAS"}, Textos(lotes, "evtTabRubrica", "codRubr", "alteracao/iniValid", "dscRubr"))
            Assert.Equal({"2 2 1.2.0000000000000000999 11144477735"}, Textos(lotes, "evtAdmissao", "indRetif", "nrRecibo", "cpfTrab"))
            Assert.Equal({"2 2024-02-05 "}, Textos(lotes, "evtAfastTemp", "dtIniAfast", "dtTermAfast"))
        End Using

        ' Rubrics 10 and 11 never sent: row 0's operation, set to Alteração, copied to every row with the column's menu.
        Using p = Programa()
            p.Inserir("Eventos", New With {.Codigo = 11, .Nome = "RUBRICA 11", .TipoRubrica = 1, .NatRubrica = 1000, .FeriasNatRubrica = 0})
            Abrir(p)
            p.Respostas.Enqueue(Sub(f)
                                    Dim dialogo = DirectCast(f, FiltroPersonalizavelForm)
                                    Dim celula = dialogo.dgvFiltro.Rows(0).Cells("TipoOperacao")
                                    celula.Value = XmlTipoOperacaoEvento.Alteração
                                    ' Only the edited cell stays selected, so its value is the one
                                    ' the menu copies.
                                    dialogo.dgvFiltro.ClearSelection()
                                    celula.Selected = True
                                    ' The menu's item as a click on it raises it (Mono's PerformClick raises only the item's Click).
                                    Dim menu = dialogo.dgvFiltro.Columns("TipoOperacao").ContextMenuStrip
                                    GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(menu, {New ToolStripItemClickedEventArgs(menu.Items(0))})
                                    dialogo.btnOK.PerformClick()
                                End Sub)
            Dim lotes = Gerar({EsocialTipoEvento.S1010}, personalizado:=True)

            ' Both rubrics go as alterations, valid from 2018-01.
            Assert.Equal({"1 10 2018-01", "1 11 2018-01"}, Textos(lotes, "evtTabRubrica", "codRubr", "alteracao/iniValid"))
        End Using
    End Sub
End Class
