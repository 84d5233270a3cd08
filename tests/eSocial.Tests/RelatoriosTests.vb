Imports System.Globalization
Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' The Relatórios menu behind the licence check (ProgramaTeste): each item's dialog answered and confirmed on a
''' database with rows it picks up; what the dialog hands to the Crystal stand-in is read back from the viewer.
''' </summary>
Public Class RelatoriosTests

    ''' <summary>
    ''' Some reports show Vazio and others VazioSelecao when nothing matches; each test checks which
    ''' one.
    ''' </summary>
    Private Const Vazio As String = "Não há nada a ser impresso."
    Private Const VazioSelecao As String = "Não há nada para ser impresso na seleção atual."

    ''' <summary>
    ''' Company 1 (CNPJ root 12345678) with ANA (id 1, mat. 10, admitted 03/2024) and BRUNO (id 2, mat. 20, dismissed
    ''' 03/2024) and their March 2024 payroll; a processed batch with ANA's S-1200 (event 1) and S-1210 (3), BRUNO's
    ''' S-2299 (2) and two refused events, with the S-5001/5002/5003 returns; a pending batch. Database opened,
    ''' employer picked.
    ''' </summary>
    Private Shared Function Programa() As ProgramaTeste
        ' The program is started at once; the rows below are inserted before Abrir, so loading the
        ' database reads them.
        Dim p As New ProgramaTeste
        p.Inserir("Empresas", New With {.Empresa = 1, .Nome = "MATRIZ", .TpInscEmpr = 1, .NrInscEmpr = "12345678000195", .NatJuridica = "206-2", .InicioAtividade = #1/1/2000#, .GrupoEsocial = 1, .Matriz = 1, .GRPSpDEPTO = 1})
        p.Inserir("Funcionarios", New With {.FuncionarioID = 1, .Empresa = 1, .Matricula = 10, .Nome = "ANA", .Atividade = 1, .Admissao = #3/5/2024#, .CodDepto = 7})
        p.Inserir("Funcionarios", New With {.FuncionarioID = 2, .Empresa = 1, .Matricula = 20, .Nome = "BRUNO", .Atividade = 3, .Admissao = #1/2/2020#, .DataRescisao = #3/20/2024#, .CodDepto = 8})
        ' Each tuple is an event code and its CP, IRRF and FGTS incidence codes.
        For Each e In {(100, "11", "11", "11"), (500, "31", "41", "00"), (510, "00", "31", "00"), (328, "00", "00", "00"), (329, "00", "00", "00")}
            p.Inserir("Eventos", New With {.Codigo = e.Item1, .Nome = "E" & e.Item1, .CodIncidContrPrevid = e.Item2, .CodIncidIrrf = e.Item3, .CodIncidFgts = e.Item4})
        Next
        ' Each tuple is an employee id, an event code and a value: ANA is 1, BRUNO is 2.
        For Each f In {(1, 100, 3000), (1, 500, 270), (1, 510, 50), (1, 328, 3000), (1, 329, 240), (2, 100, 2000), (2, 500, 160), (2, 328, 2000), (2, 329, 160)}
            p.Inserir("FuncionarioFolha", New With {.FuncionarioID = f.Item1, .Codigo = f.Item2, .Valor = CDec(f.Item3)})
        Next
        ' Each tuple is a lot status and a protocol; the lot with protocol 0000002 is the one the
        ' pending report lists.
        For Each l In {(2, "1.2.202403.0000001"), (1, "1.2.202403.0000002")}
            p.Inserir("EsocialMsgLotes", New With {.Ambiente = 1, .EmpregadorNrInsc = "12345678", .TransmissorNrInsc = "12345678", .ProtocoloEnvio = l.Item2, .DataHoraRecepcao = #3/10/2024#, .Status = l.Item1})
        Next
        ' Each tuple is an event type, a name and a receipt number; CARLA's empty receipt and
        ' DANI's null one make both refused.
        For Each e In {(1200, "ANA", "1.1.1"), (2299, "BRUNO", "1.1.2"), (1210, "ANA", "1.1.3"), (1200, "CARLA", ""), (1200, "DANI", Nothing)}
            p.Inserir("EsocialMsgEventos", New With {.IdEsocialMsgLote = 1, .Ambiente = 1, .CodEmpresa = 1, .TipoEvento = e.Item1, .Competencia = "2024-03", .IndPeriodoApuracao = 1,
                                                     .DescrRegistroWelralix = e.Item2, .DataHoraProcessamento = #3/10/2024 8:00:00 AM#, .NrRecibo = e.Item3})
        Next
        ' Each tuple is an event id, an employee id, a return type, a value type, a value and a
        ' discount.
        For Each r In {(1, 1, 5001, 110, 3000, 0), (1, 1, 5001, 210, 270, 0), (1, 1, 5001, 108201, 270, 270), (1, 1, 5003, 11, 3000, 0), (1, 1, 5003, 51, 240, 0),
                       (3, 1, 5002, 11, 3000, 0), (3, 1, 5002, 31, 50, 0), (3, 1, 5002, 56107, 0, 50),
                       (2, 2, 5001, 110, 2000, 0), (2, 2, 5003, 11, 2000, 0), (2, 2, 5003, 51, 150, 0)}
            Retorno(p, r.Item1, r.Item2, r.Item3, r.Item4, r.Item5, r.Item6)
        Next
        p.Abrir()
        ' Passing no companies ticks every child node of the employer.
        p.SelecionarEmpregador("12345678")
        Return p
    End Function

    ''' <summary>
    ''' The anonymous type's property names come from these parameters, so tipoEvento, tipoValor and
    ''' valor must match the column names.
    ''' </summary>
    Private Shared Sub Retorno(p As ProgramaTeste, idEvento As Integer, func As Integer, tipoEvento As Integer, tipoValor As Integer, valor As Decimal, desconto As Decimal)
        p.Inserir("EsocialMsgEventoRetorno", New With {.IdEsocialMsgEvento = idEvento, .FuncionarioID = func, .DtCompetencia = #3/1/2024#, tipoEvento, tipoValor, valor, .ValorDesconto = desconto})
    End Sub

    ''' <summary>
    ''' Clicks the menu item; the dialog gets ajuste, then OK. Returns the viewer's title with the parameters, then
    ''' the rows handed over as "a|b|..." (Nothing when no viewer opened); the viewer is closed.
    ''' </summary>
    Private Shared Function Relatorio(p As ProgramaTeste, item As ToolStripItem, Optional ajuste As Action(Of Form) = Nothing) As String()
        p.Respostas.Enqueue(Sub(f)
                                ajuste?.Invoke(f)
                                ' Find searches the whole control tree. If Single throws,
                                ' Responder records the exception in Mensagens.
                                CType(f.Controls.Find("btnOK", True).Single(), Button).PerformClick()
                            End Sub)
        ' PerformClick returns after the dialog closes, so the viewer is looked up then.
        item.PerformClick()
        Dim viewer = Application.OpenForms.OfType(Of frmCrystalRdcViewer).SingleOrDefault()
        If viewer Is Nothing Then Return Nothing
        ' Values are formatted with the invariant culture, so a date reads as 03/10/2024 00:00:00
        ' and a decimal uses a dot.
        Dim linhas = {viewer.Text & String.Concat(viewer.CRViewer.ParameterFieldInfo.Select(Function(x) $" {x.Key}={x.Value}"))}.Concat(
            From r In CType(viewer.CRViewer.ReportSource, ReportDocument).Database.Tables.Single().Data.Rows.Cast(Of DataRow)
            Select String.Join("|", r.ItemArray.Select(Function(v) Convert.ToString(v, CultureInfo.InvariantCulture)))).ToArray()
        viewer.Close()
        ' The viewer must be disposed by Close, so the next call's SingleOrDefault finds at most
        ' one.
        Assert.True(viewer.IsDisposed)
        Return linhas
    End Function

    Private Shared Function Matricula(numero As Integer) As Action(Of Form)
        Return Sub(f)
                   ' The control is found by name, so any report dialog with optMatricula and
                   ' txtMatricula can take this answer.
                   CType(f.Controls.Find("optMatricula", True).Single(), RadioButton).Checked = True
                   f.Controls.Find("txtMatricula", True).Single().Text = CStr(numero)
               End Sub
    End Function

    <Fact>
    Public Sub LotesPendentes_OsDoEmpregadorAindaNaoProcessados()
        Using p = Programa()
            Assert.Equal({"Lotes pendentes", "2|03/10/2024 00:00:00|1.2.202403.0000002|12345678|"}, Relatorio(p, p.Mdi.RelLotesPendentesMenu))
            ' Once every lot has status 2 nothing is pending: no viewer opens, and the selection
            ' message is recorded.
            p.Executar("UPDATE EsocialMsgLotes SET Status = 2")
            Assert.Null(Relatorio(p, p.Mdi.RelLotesPendentesMenu))
            Assert.Equal({VazioSelecao}, p.Mensagens)
        End Using
    End Sub

    <Fact>
    Public Sub EventosAceitosERecusados_PeloReciboNoPeriodo()
        Using p = Programa()
            Assert.Equal({"Eventos aceitos", "1200|2024-03|ANA|03/10/2024 08:00:00|1.1.1|1.2.202403.0000001", "1210|2024-03|ANA|03/10/2024 08:00:00|1.1.3|1.2.202403.0000001",
                          "2299|2024-03|BRUNO|03/10/2024 08:00:00|1.1.2|1.2.202403.0000001"}, Relatorio(p, p.Mdi.RelEventosAceitosMenu))
            Assert.Equal({"Eventos recusados", "1200|2024-03|CARLA|03/10/2024 08:00:00||1.2.202403.0000001", "1200|2024-03|DANI|03/10/2024 08:00:00||1.2.202403.0000001"},
                         Relatorio(p, p.Mdi.RelEventosRecusadosMenu))
            ' Every event was processed on 3/10, before the From date 3/11, so the list is empty.
            Assert.Null(Relatorio(p, p.Mdi.RelEventosAceitosMenu, Sub(f) CType(f, RelEventosAceitos).dtpDe.Value = #3/11/2024#))
            Assert.Equal({VazioSelecao}, p.Mensagens)
        End Using
    End Sub

    <Fact>
    Public Sub MovimentacoesDeFuncionarios_AdmitidosEDemitidosNaCompetencia()
        Using p = Programa()
            Assert.Equal({"Movimentações de entrada e saída de funcionários", "1|10|ANA|03/05/2024 00:00:00|", "1|20|BRUNO|01/02/2020 00:00:00|03/20/2024 00:00:00"},
                         Relatorio(p, p.Mdi.RelMovimentacoesToolStripMenuItem))
            ' With both employees admitted in 2020 and active, nothing moved in the competence.
            p.Executar("UPDATE Funcionarios SET Admissao = ?, Atividade = 1", #1/2/2020#)
            Assert.Null(Relatorio(p, p.Mdi.RelMovimentacoesToolStripMenuItem))
            Assert.Equal({VazioSelecao}, p.Mensagens)
        End Using
    End Sub

    <Fact>
    Public Sub ConferenciaDosTotalizadores_RetornosContraAFolha()
        Using p = Programa()
            ' BRUNO's FGTS deposit is traced as 150 returned against 160 in payroll code 329, a
            ' difference of 10.
            Assert.Equal({"Conferência dos totalizadores da Folha",
                          "1|S-5001-INSS|108201-CP empregado/avulso (8%, 9%, 11%)|0|0|270|0|0", "1|S-5001-INSS|11-INSS Base Mês|3000|0|0|3000|0", "1|S-5001-INSS|21-INSS Desconto Mês|0|0|270|270|0",
                          "1|S-5002-IRRF|056107-IRRF Trabalho Assalariado|0|0|50|0|0", "1|S-5002-IRRF|11-IRRF Base Mês|3000|0|0|3000|0", "1|S-5002-IRRF|31-IRRF Desconto Mês|0|0|50|50|0",
                          "1|S-5003-FGTS|11-Base de Cálculo do FGTS|3000|0|0|3000|0", "1|S-5003-FGTS|51-Depósito do FGTS|0|0|240|240|0",
                          "2|S-5001-INSS|11-INSS Base Mês|2000|0|0|2000|0", "2|S-5003-FGTS|11-Base de Cálculo do FGTS|2000|0|0|2000|0", "2|S-5003-FGTS|51-Depósito do FGTS|0|0|150|160|10"},
                         Relatorio(p, p.Mdi.ConfTotalFolhaToolStripMenuItem))
            ' Skip(1) drops the title line; only BRUNO's rows are left.
            Assert.Equal({"2|S-5001-INSS|11-INSS Base Mês|2000|0|0|2000|0", "2|S-5003-FGTS|11-Base de Cálculo do FGTS|2000|0|0|2000|0", "2|S-5003-FGTS|51-Depósito do FGTS|0|0|150|160|10"},
                         Relatorio(p, p.Mdi.ConfTotalFolhaToolStripMenuItem, Matricula(20)).Skip(1))
            Assert.Null(Relatorio(p, p.Mdi.ConfTotalFolhaToolStripMenuItem, Matricula(99)))
            Assert.Equal({Vazio}, p.Mensagens)
        End Using
    End Sub

    <Fact>
    Public Sub TotalizadoresDaFolha_InssIrrfEFgts()
        Using p = Programa()
            ' ANA's history rows, as date, TipoFolha, code and value; which of them appear depends
            ' on the type of report.
            For Each h In {(#2/1/2024#, 1, 100, 2900), (#3/1/2024#, 4, 510, 45), (#3/1/2024#, 7, 100, 1000), (#3/1/2024#, 2, 100, 500)}
                p.Inserir("HistFolha", New With {.FuncionarioID = 1, .DataCalculo = h.Item1, .TipoFolha = h.Item2, .Codigo = h.Item3, .Valor = CDec(h.Item4)})
            Next
            Assert.Equal({"Totalizadores da Folha INSS=True IRRF=False FGTS=False", "2|100|2000|03/2024|B", "2|500|160|03/2024|R"},
                         Relatorio(p, p.Mdi.CálculosDaFolhaToolStripMenuItem, Matricula(20)))
            ' For FGTS, ANA gets both the 3000 from payroll and 500 from history; the history rows
            ' with TipoFolha 4 and 7 do not appear.
            Assert.Equal({"Totalizadores da Folha INSS=False IRRF=False FGTS=True", "1|100|3000|03/2024|", "1|100|500|03/2024|", "2|100|2000|03/2024|"},
                         Relatorio(p, p.Mdi.CálculosDaFolhaToolStripMenuItem, Sub(f) CType(f, RelCalculosFolha).optFGTS.Checked = True))
            ' IRRF with RegCaixa: ANA's history of the month before and of the month, BRUNO (dismissed) the payroll.
            p.Executar("UPDATE Empresas SET RegCaixa = 1")
            ' RegCaixa brings in ANA's February history, 2900, and her March rows; BRUNO's
            ' discount is marked D instead of R.
            Assert.Equal({"Totalizadores da Folha INSS=False IRRF=True FGTS=False", "1|100|2900|02/2024|B", "1|510|45|03/2024|R", "1|100|1000|03/2024|B",
                          "2|100|2000|03/2024|B", "2|500|160|03/2024|D"},
                         Relatorio(p, p.Mdi.CálculosDaFolhaToolStripMenuItem, Sub(f) CType(f, RelCalculosFolha).optIRRF.Checked = True))
            Assert.Null(Relatorio(p, p.Mdi.CálculosDaFolhaToolStripMenuItem, Matricula(99)))
            Assert.Equal({VazioSelecao}, p.Mensagens)
        End Using
    End Sub

    <Fact>
    Public Sub ConferenciaDeCP_S5001ContraOsCodigosDaFolha_MaisDe30LinhasPorFuncionario()
        Using p = Programa()
            ' ANA's base is also in code 291, which the base type matches; BRUNO's 2000 only in codes of other types (100, 328).
            p.Inserir("Eventos", New With {.Codigo = 291, .Nome = "E291", .CodIncidContrPrevid = "00", .CodIncidIrrf = "00", .CodIncidFgts = "00"})
            p.Inserir("FuncionarioFolha", New With {.FuncionarioID = 1, .Codigo = 291, .Valor = 3000D})
            ' Code 291 gives ANA's base of 3000 on both sides; BRUNO's base is 2000 against 0.
            Assert.Equal({"Conferência da Contribuição Previdenciária (CP)", "1||110-INSS Base Mês (Folha + Férias)|3000|3000", "1||210-INSS Desconto Mês (Folha + Férias)|270|270",
                          "1||108201-CP empregado/avulso (8%, 9%, 11%)|270|270", "2||110-INSS Base Mês (Folha + Férias)|2000|0"}, Relatorio(p, p.Mdi.MenuConferirCP))
            For i = 1 To 30
                Retorno(p, 2, 2, 5001, 109000 + i, i, i)
            Next
            Dim bruno = Relatorio(p, p.Mdi.MenuConferirCP, Matricula(20))
            ' 32 lines are the title, BRUNO's base row and the 30 added returns.
            Assert.Equal(32, bruno.Length)
            ' Code 109030 has no label, so nothing follows the dash.
            Assert.Equal("2||109030-|30|30", bruno.Last())
            Assert.Null(Relatorio(p, p.Mdi.MenuConferirCP, Matricula(99)))
            Assert.Equal({Vazio}, p.Mensagens)
        End Using
    End Sub

    <Fact>
    Public Sub ConferenciaDeFGTS_S5003ContraAFolha_TomadorEMaisDe20Linhas()
        Using p = Programa()
            ' The second column is the employee's CodDepto: 7 for ANA, 8 for BRUNO.
            Assert.Equal({"Conferência do FGTS", "1|7|Base de Cálculo do FGTS|3000|3000", "1|7|Depósito do FGTS|240|240", "2|8|Base de Cálculo do FGTS|2000|2000", "2|8|Depósito do FGTS|150|160"},
                         Relatorio(p, p.Mdi.ConferênciaDeFGTSToolStripMenuItem))
            For i = 1 To 20
                Retorno(p, 2, 2, 5003, 100 + i, i, i)
            Next
            Dim bruno = Relatorio(p, p.Mdi.ConferênciaDeFGTSToolStripMenuItem, Matricula(20))
            ' 23 lines are the title, BRUNO's two rows and the 20 added returns.
            Assert.Equal(23, bruno.Length)
            Assert.Equal("2|8||20|20", bruno.Last())
            Assert.Null(Relatorio(p, p.Mdi.ConferênciaDeFGTSToolStripMenuItem, Matricula(99)))
            Assert.Equal({Vazio}, p.Mensagens)
        End Using
    End Sub

    <Fact>
    Public Sub ConferenciaDeIRRF_SoOsRetornosS5002()
        Using p = Programa()
            ' A code the report has no label for (15): left out, its value carried into no other row.
            Retorno(p, 3, 1, 5002, 15, 100, 0)
            Assert.Equal({"Conferência do Imposto de Renda Retido na Fonte (IRRF)", "1|S-5002-IRRF|056107-IRRF Trabalho Assalariado|0|0|50|0|0",
                          "1|S-5002-IRRF|11-IRRF Base Mês|3000|0|0|3000|0", "1|S-5002-IRRF|31-IRRF Desconto Mês|0|0|50|50|0"},
                         Relatorio(p, p.Mdi.ConferênciaDeIRRFToolStripMenuItem))
            ' BRUNO has no S-5002 return, so the report is empty.
            Assert.Null(Relatorio(p, p.Mdi.ConferênciaDeIRRFToolStripMenuItem, Matricula(20)))
            Assert.Equal({Vazio}, p.Mensagens)
        End Using
    End Sub

End Class
