Imports System.Configuration
Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading
Imports System.Windows.Forms
Imports Welralix.Sped
Imports Welralix.Sped.Esocial

''' <summary>
''' Sending, querying and reading back batches behind the licence check (ProgramaTeste), against the eSocial web-service
''' stand-in (stubs/EsocialWs) that the tests start at the address of their App.config (EsocialServicosUrl), with the
''' test certificates of its make-certs.sh.
''' </summary>
Public Class EnvioConsultaLoteTests
    ''' <summary>
    ''' One server serves every test of the class: the Lazy builds it on the first Servidor.Value,
    ''' which is why each test that talks to the service reads Value first; later reads return the
    ''' same running instance.
    ''' </summary>
    Private Shared ReadOnly Servidor As New Lazy(Of EsocialWs.Servidor)(
        Function()
            ' The configured URL is a format string; filling its two placeholders with empty
            ' strings lets it parse as a Uri, and only its port is kept, so the program and the
            ' server meet on the same port.
            Dim s As New EsocialWs.Servidor(New Uri(String.Format(ConfigurationManager.AppSettings("EsocialServicosUrl"), "", "")).Port,
                                            New X509Certificate2(Path.Combine(ProgramaTeste.Certificados.Value, "servidor.pfx"), "esocial"))
            ' Executar runs on its own thread so the test thread stays free to drive the program;
            ' IsBackground keeps that thread from holding the test process open once the tests
            ' end.
            Call New Thread(AddressOf s.Executar) With {.IsBackground = True}.Start()
            Return s
        End Function)

    ' The program behind the licence check on a database with the employer and two rubrics, its employer picked.
    Private Shared Function Programa() As ProgramaTeste
        ' The rows must go in before Abrir opens the database, and SelecionarEmpregador comes
        ' after it, passing the first eight digits of NrInscEmpr.
        Dim p As New ProgramaTeste
        p.Inserir("Empresas", New With {.Empresa = 1, .Nome = "MATRIZ", .TpInscEmpr = 1, .NrInscEmpr = "12345678000195", .NatJuridica = "206-2", .InicioAtividade = #1/1/2000#, .GrupoEsocial = 1, .Matriz = 1})
        p.Inserir("EmpresaMesCorrente", New With {.Empresa = 1, .CalcularPIS = 0})
        ' Two rubrics give a batch of two events, so the altered run can spoil the second (rubric
        ' 2) while the first (rubric 1) is still accepted.
        For Each r In {New With {.Codigo = 1, .Nome = "SALARIO"}, New With {.Codigo = 2, .Nome = "HORAS EXTRAS"}}
            p.Inserir("Eventos", New With {r.Codigo, r.Nome, .TipoRubrica = 1, .NatRubrica = 1000, .FeriasNatRubrica = 0, .CodIncidContrPrevid = "11", .CodIncidIrrf = "11", .CodIncidFgts = "11"})
        Next
        p.Abrir()
        p.SelecionarEmpregador("12345678")
        Return p
    End Function

    ''' <summary>
    ''' Single throws unless exactly one mensageria window is open, so this is read only after
    ''' Programa has opened the program and picked the employer.
    ''' </summary>
    Private Shared ReadOnly Property Janela As ChdMensageria
        Get
            Return Application.OpenForms.OfType(Of ChdMensageria).Single()
        End Get
    End Property

    ' Queues the answer to the certificate dialog (stubs/CertPicker) of the next run: the employer's test certificate.
    ' The choice is cleared first so that the dialog comes. With alterar, the run's second event is altered after
    ' signing (as on its way to the service), which the service refuses.
    Private Shared Sub Certificado(p As ProgramaTeste, Optional alterar As Boolean = False)
        ' The chosen employer certificate is cached in a private static field; setting it to
        ' Nothing makes the next run ask again, so each queued answer is taken by its own run. The
        ' field is bound by name, so renaming it breaks these tests only at run time.
        GetType(GerenciadorCertificados).GetField("_certEmpregador", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        Dim cert As New X509Certificate2(Path.Combine(ProgramaTeste.Certificados.Value, "empregador.crt"))
        p.Respostas.Enqueue(
            Sub(f)
                Dim lista = f.Controls.OfType(Of ListBox).Single()
                ' An entry reads as the subject's simple name, two spaces, a bar, two spaces and
                ' the issuer's simple name (the True argument picks the issuer); FindString
                ' matches from the start of the entry.
                lista.SelectedIndex = lista.FindString($"{cert.GetNameInfo(X509NameType.SimpleName, False)}  |  {cert.GetNameInfo(X509NameType.SimpleName, True)}")
                If alterar Then
                    ' The handler is hooked while the dialog is answered, before the batch is
                    ' built, so it sees that run's progress steps.
                    Dim ger = CType(GetType(ChdMensageria).GetProperty("_gerMensageriaEvento", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Janela), GerenciadorMensageriaEvento)
                    AddHandler ger.AtualizarProgresso,
                        Sub(e)
                            ' At CriacaoDoLoteCompletou the batch exists with its events already
                            ' signed; every other step is ignored.
                            If e.Etapa <> EtapasProcessoMensageria.CriacaoDoLoteCompletou Then Return
                            Dim lote = CType(GetType(LoteEventos).GetField("_lote", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(ger.Guia.GerenciadorLote.Lotes(0)), EnvioLoteEventos.eSocial)
                            ' evento(1) is the second event, counting from zero, so rubric 2; a
                            ' space appended inside its content changes what was signed, and the
                            ' service answers code 142 for that event alone while rubric 1 stays
                            ' accepted.
                            lote.envioLoteEventos.eventos.evento(1).Any.FirstChild.FirstChild.InnerXml &= " "
                        End Sub
                End If
                f.AcceptButton.PerformClick()
            End Sub)
    End Sub

    ' Mensageria's Iniciar for the S-1010 rubrics.
    Private Shared Function EnviarRubricas(p As ProgramaTeste, Optional alterar As Boolean = False) As String
        ' Find searches the whole tree, and Single needs exactly one node with S-1010's key name;
        ' checking it is what makes the run take that type.
        Janela.trvEventos.Nodes.Find(Eventos.ObterNomeChave(EsocialTipoEvento.S1010), True).Single().Checked = True
        Certificado(p, alterar)
        ' The log is read right after the click, so the send, its return and the processing query
        ' all finish within PerformClick.
        Janela.tsbIniciar.PerformClick()
        Return Janela.rtbLog.Text
    End Function

    Private Shared Function Valores(sql As String) As String()
        ' Each row becomes its columns joined by spaces, e.g. IdRegistroWelralix 1 with 'aceito'
        ' gives "1 aceito".
        Return MyApp.db.ExecuteDataSet(sql, True, Nothing).DataTableObject.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)).ToArray()
    End Function

    <Fact>
    Public Sub EnviaRubricas_GuardaLoteRecibosEOcorrencias_ARecusadaVoltaAoEnvio()
        Dim s = Servidor.Value
        Using p = Programa()
            Dim log = EnviarRubricas(p, alterar:=True)
            Assert.Contains(" • Rubrica: 002-HORAS EXTRAS [Tabela='Geral', IniValid='2018-01', Operação='Inclusão']." & vbLf &
                            "   -> 142: Assinatura digital do evento inválida ou ausente. [Localização: /eSocial/Signature]" & vbLf &
                            " • Foram processados com sucesso 1 de 2 eventos enviados no lote.", log.Replace(vbCrLf, vbLf))
            ' Status 2 picks the batch whose processing came back; its protocol names the files
            ' saved for it.
            Dim protocolo = CStr(MyApp.db.ExecuteScalar("SELECT ProtocoloEnvio FROM EsocialMsgLotes WHERE Status = 2"))
            ' An event counts as accepted when it has a receipt; only processed events of that
            ' batch are listed, ordered by rubric.
            Assert.Equal({"1 aceito", "2 recusado"}, Valores("SELECT ev.IdRegistroWelralix, IIf(ev.NrRecibo IS NULL, 'recusado', 'aceito') FROM EsocialMsgEventos AS ev INNER JOIN EsocialMsgLotes AS lt ON lt.Id = ev.IdEsocialMsgLote" &
                                                        " WHERE lt.Status = 2 AND ev.DataHoraProcessamento IS NOT NULL ORDER BY ev.IdRegistroWelralix"))
            Assert.Equal({"2 142"}, Valores("SELECT ev.IdRegistroWelralix, o.Codigo FROM EsocialMsgEventosOcorrencias AS o INNER JOIN EsocialMsgEventos AS ev ON ev.Id = o.IdEsocialMsgEvento"))
            For Each etapa In {"EnvioLote", "RetornoEnvioLote", "RetornoProcessamento"}
                ' Each of the three steps leaves a file named by the shortened protocol, the type
                ' and the step, e.g. the shortened protocol followed by _S-1010_EnvioLote.xml.
                Assert.True(File.Exists(MyApp.CombinarPastaSaida($"{GerenciadorLote.ObterNrProtocoloEnvioResumido(protocolo)}_S-1010_{etapa}.xml")), etapa)
            Next

            ' The unaltered second run offers only the refused rubric again, so its batch has one
            ' event, and it is accepted.
            Assert.Contains("Foram processados com sucesso 1 de 1 eventos", EnviarRubricas(p))
            ' One event with a receipt per rubric: rubric 1 was not sent a second time, and rubric
            ' 2 now has the receipt of the second run.
            Assert.Equal({"1 1", "2 1"}, Valores("SELECT IdRegistroWelralix, COUNT(*) FROM EsocialMsgEventos WHERE Len(NrRecibo) > 0 GROUP BY IdRegistroWelralix"))
            Assert.Empty(p.Mensagens)
        End Using
    End Sub

    ' Ferramentas' pending-batch tool: a batch sent but not yet processed is queried (checked for it by default, being
    ' recent), an old one ticked for discarding is discarded.
    <Fact>
    Public Sub LotesPendentes_ConsultaORecenteEDescartaOAntigo()
        Dim s = Servidor.Value
        Using p = Programa()
            ' A real send first leaves a batch with a protocol the service knows; the two updates
            ' then make it look sent but not processed, so the query has to bring the receipts
            ' back.
            EnviarRubricas(p)
            p.Executar("UPDATE EsocialMsgLotes SET Status = 1")
            p.Executar("UPDATE EsocialMsgEventos SET NrRecibo = NULL, DataHoraProcessamento = NULL")
            ' Received 40 days ago, this batch is the old one offered for discarding.
            p.Inserir("EsocialMsgLotes", New With {.Ambiente = 1, .EmpregadorNrInsc = "12345678", .ProtocoloEnvio = "1.1.202401.0000000000000000001", .DataHoraRecepcao = Now.AddDays(-40), .Status = 1})
            Dim marcados As Object() = Nothing, total As String = Nothing
            ' As a user: a click ticks the old batch; clicks open the recent one's Ação and Descartar is picked (refused).
            p.Respostas.Enqueue(Sub(f)
                                    Dim ferramenta = CType(f, LotesPendentesToolForm)
                                    ' Column 0 before any click: the old batch in row 0 unticked,
                                    ' the recent one in row 1 ticked.
                                    marcados = ferramenta.dgvFiltro.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value).ToArray()
                                    ProgramaTeste.ClicarCelula(ferramenta.dgvFiltro, 0, 0)
                                    total = ferramenta.lblTotal.Text
                                    ProgramaTeste.ClicarCelula(ferramenta.dgvFiltro, 5, 1)
                                    ProgramaTeste.ClicarCelula(ferramenta.dgvFiltro, 5, 1)
                                    Dim acao = CType(ferramenta.dgvFiltro.EditingControl, ComboBox)
                                    acao.SelectedIndex = 1
                                    ' Setting SelectedIndex in code does not raise
                                    ' SelectionChangeCommitted, so the protected method that
                                    ' raises it is invoked by reflection, as a user's pick would.
                                    GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(acao, {EventArgs.Empty})
                                    ferramenta.btnOK.PerformClick()
                                End Sub)
            Certificado(p)
            Janela.tsbVerificarLotesPendentes.PerformClick()
            Assert.Equal({False, True}, marcados)
            Assert.Equal("Total de registros selecionados: 2 (de 2)", total)
            Assert.Equal({"Não é permitido descartar um lote que tenha sido enviado há menos de 6 horas."}, p.Mensagens)
            ' Ordered by reception the old batch comes first: discarded, status 3; the recent one
            ' was queried and processed, status 2.
            Assert.Equal({"3", "2"}, Valores("SELECT Status FROM EsocialMsgLotes ORDER BY DataHoraRecepcao"))
            Assert.Contains("Processo de consulta aos lotes PENDENTES finalizado.", Janela.rtbLog.Text)
            ' The query restored the receipts of both rubrics.
            Assert.Equal(2, MyApp.db.ExecuteScalar("SELECT COUNT(*) FROM EsocialMsgEventos WHERE Len(NrRecibo) > 0"))
        End Using
    End Sub

    ' Eventos > Visualizar eventos enviados lists the accepted rubric and, under Recusados, the refused one; the details
    ' window of the accepted one names the batch's saved files and zips them, then has the folder opened (the desktop's
    ' xdg-open, here a script on PATH that notes what it is given).
    <Fact>
    Public Sub EventosEnviados_FiltraEDetalha_ZipaOsArquivosDoLote()
        Dim s = Servidor.Value
        Using p = Programa()
            EnviarRubricas(p, alterar:=True)
            ' From here the paths handed to the folder opener are noted, read back below through
            ' p.Enderecos.
            p.AnotarEnderecos()
            Dim linhas As New List(Of String), detalhes As String() = Nothing
            p.Respostas.Enqueue(Sub(f)
                                    Dim v = CType(f, EventosEnviadosViewer)
                                    ' Only S-1010 events; the filters are applied in turn, refused
                                    ' first, so linhas holds rubric 2 before rubric 1.
                                    v.optEventosEscolher.Checked = True
                                    v.cboEvento.SelectedItem = 1010
                                    For Each estado In {v.optEstadoRecusados, v.optEstadoAceitos}
                                        estado.Checked = True
                                        v.btnAplicarFiltro.PerformClick()
                                        linhas.AddRange(v.dgvEventos.Rows.Cast(Of DataGridViewRow).Select(Function(r) $"{r.Cells("ColDescricao").Value}"))
                                    Next
                                    ' Row 0 of the last filter, the accepted rubric 1, is the one
                                    ' whose details open.
                                    v.dgvEventos.Rows(0).Selected = True
                                    v.btnDetalhes.PerformClick()
                                    v.Close()
                                End Sub)
            p.Respostas.Enqueue(Sub(f)
                                    Dim d = CType(f, EventosEnviadosDetalhes)
                                    detalhes = {d.txtNrRecibo.Text, d.txtArquivoEnvio.Text, d.txtArquivoRetorno.Text}
                                    d.btnPrepararParaEnvio.PerformClick()
                                    d.Close()
                                End Sub)
            ' The menu opens the viewer, and the two queued answers are taken in order: viewer,
            ' then details.
            p.Mdi.VisualizarEventosAceitosMenu.PerformClick()

            ' Blank descriptions are dropped before comparing.
            Assert.Equal({"Rubrica: 002-HORAS EXTRAS [Tabela='Geral', IniValid='2018-01', Operação='Inclusão']",
                          "Rubrica: 001-SALARIO [Tabela='Geral', IniValid='2018-01', Operação='Inclusão']"}, linhas.Where(Function(l) l <> ""))
            Dim lote = GerenciadorLote.ObterNrProtocoloEnvioResumido(CStr(MyApp.db.ExecuteScalar("SELECT ProtocoloEnvio FROM EsocialMsgLotes")))
            ' The details name the send file and the processing return, not the send return.
            Assert.Equal({CStr(MyApp.db.ExecuteScalar("SELECT NrRecibo FROM EsocialMsgEventos WHERE IdRegistroWelralix = 1")), $"{lote}_S-1010_EnvioLote.xml", $"{lote}_S-1010_RetornoProcessamento.xml"}, detalhes)
            ' The zip goes to the output folder's temp subfolder, named by the shortened protocol,
            ' the type and _Xml.zip.
            Dim zip = Path.Combine(MyApp.PastaSaida, "temp", $"{lote}_S-1010_Xml.zip")
            Using arquivo = Compression.ZipFile.OpenRead(zip)
                Assert.Equal(detalhes.Skip(1), arquivo.Entries.Select(Function(e) e.Name))
            End Using
            ' The folder is handed over once, its backslashes turned to forward slashes.
            Assert.Equal({Path.GetDirectoryName(zip).Replace("\", "/")}, p.Enderecos(1))
            Assert.Empty(p.Mensagens)
        End Using
    End Sub

    ' Ferramentas > Resgatar número de recibo: S-1200 events with no receipt (an empty one and a NULL one) are read, and
    ' get the one in the batch's saved processing return.
    <Fact>
    Public Sub ResgataReciboDoRetornoSalvo()
        ' No server here: the receipts come from a processing return already on disk.
        Using p = Programa()
            Const Protocolo = "1.1.202403.0000000000000000042"
            p.Inserir("EsocialMsgLotes", New With {.Ambiente = 1, .EmpregadorNrInsc = "12345678", .ProtocoloEnvio = Protocolo, .DataHoraRecepcao = Now, .Status = 2})
            ' An empty receipt here and a NULL one in the next row: both count as missing.
            p.Inserir("EsocialMsgEventos", New With {.IdEsocialMsgLote = 1, .Ambiente = 1, .IdEvento = "ID1", .CodEmpresa = 1, .TipoEvento = 1200, .NrRecibo = ""})
            p.Inserir("EsocialMsgEventos", New With {.IdEsocialMsgLote = 1, .Ambiente = 1, .IdEvento = "ID2", .CodEmpresa = 1, .TipoEvento = 1200})
            ' Each id gets an evento whose nested return carries the receipt "1.1." & id, e.g. ID2
            ' gets 1.1.ID2, so the assertion shows which receipt reached which row.
            Dim retornos = String.Concat({"ID1", "ID2"}.Select(Function(id) $"<evento Id=""{id}""><retornoEvento><eSocial xmlns=""http://www.esocial.gov.br/schema/evt/retornoEvento/v1_2_1"">" &
                                                                  $"<retornoEvento Id=""{id}""><recibo><nrRecibo>1.1.{id}</nrRecibo></recibo></retornoEvento></eSocial></retornoEvento></evento>"))
            ' The name is built by the program's own MontarNomeArquivoXml from the protocol,
            ' S-1200 and the processing-return step, so the tool finds the file.
            File.WriteAllText(MyApp.CombinarPastaSaida(Eventos.MontarNomeArquivoXml(Protocolo, EsocialTipoEvento.S1200, EtapaComunicacao.RetornoProcessamento)),
                              $"<eSocial xmlns=""http://www.esocial.gov.br/schema/lote/eventos/envio/retornoProcessamento/v1_3_0""><retornoProcessamentoLoteEventos><retornoEventos>{retornos}</retornoEventos></retornoProcessamentoLoteEventos></eSocial>")
            p.Respostas.Enqueue(Sub(f)
                                    Dim resgate = CType(f, ResgatarRecibo)
                                    resgate.chk1200.Checked = True
                                    resgate.btnOK.PerformClick()
                                End Sub)
            p.Mdi.ResgatarNumeroDeReciboToolStripMenuItem.PerformClick()
            Assert.Equal({"S-1200: Foram atualizados 2 registros com sucesso."}, p.Mensagens)
            ' Both rows, the empty and the NULL one, got their own receipt, matched by IdEvento.
            Assert.Equal({"ID1 1.1.ID1", "ID2 1.1.ID2"}, Valores("SELECT IdEvento, NrRecibo FROM EsocialMsgEventos ORDER BY Id"))
        End Using
    End Sub

End Class
