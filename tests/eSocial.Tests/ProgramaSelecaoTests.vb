Imports System.Windows.Forms

''' <summary>
''' The main window's jobs on an open database behind the licence check (ProgramaTeste): employer and employees in
''' the tool strip, the Visão/Seleção settings that drive the navigation, and Ferramentas > Opções.
''' </summary>
Public Class ProgramaSelecaoTests

    ''' <summary>
    ''' The drop-downs open as modal windows; the ProgramaTeste timer hands each one the next queued
    ''' answer, in order, and closes and records any message box.
    ''' </summary>
    <Fact>
    Public Sub EscolheEmpregadorEmpresaEFuncionario_AMensageriaRecebeAMudanca()
        ' Disposing the ProgramaTeste closes the main window, restores XDG_DATA_HOME and PATH, and
        ' deletes its temporary folder, so each Using block gets its own database and INI.
        Using p As New ProgramaTeste
            ' The rows go in before Abrir so that loading the database sees them.
            ProgramaBancoDadosTests.Empresas(p)
            ' Abrir queues the login answer first, so it must come before any other Enqueue: the
            ' queue is first-in first-out, and the login dialog takes the first answer.
            p.Abrir()
            ' Single fails unless exactly one messaging window is open after the database loads;
            ' its filter is empty before any employer is chosen.
            Dim mensageria = Application.OpenForms.OfType(Of ChdMensageria).Single()
            Assert.Equal("", mensageria.cboFiltro.Text)

            ' This queues a tick on root node "12345678" and on only the child node whose company
            ' is 2, then opens the drop-down; the next lines reopen it on that choice.
            p.SelecionarEmpregador("12345678", 2)
            ' Reopened and OK without a change, the drop-down keeps the employer and its company.
            p.Respostas.Enqueue(Sub(f) p.Mdi.EmpregadorDropDown.btnOK.PerformClick())
            ' Clicar calls the protected OnClick through reflection, which opens the drop-down
            ' modally; the call returns once the queued answer has closed it.
            ProgramaTeste.Clicar(p.Mdi.EmpregadorDropDown)
            ' Only company 2 was ticked, yet the representative company stays 1; the selected list
            ' holds just the Short 2.
            Assert.Equal(1, MyApp.EmpregadorSelecionado.CodEmpresaRepresentante)
            Assert.Equal({2S}, MyApp.EmpregadorSelecionado.ListaEmpresasSelecionadas)
            ' A partial pick of the employer's companies shows as the "(parcial)" suffix, and the
            ' messaging filter switches to "Personalizado".
            Assert.EndsWith("(parcial)", p.Mdi.EmpregadorDropDown.Text)
            Assert.Equal("Personalizado", mensageria.cboFiltro.Text)

            ' Two answers go to one window. The first chooses "only one" with no matrícula, which
            ' raises a message box that is closed and recorded. The window stays open, so the next
            ' tick gives it the second answer, which types 42.
            Dim selecao = p.Mdi.SelecaoDropDown
            p.Respostas.Enqueue(Sub(f)
                                    selecao.optApenasUm.Checked = True
                                    selecao.btnOK.PerformClick()
                                End Sub)
            p.Respostas.Enqueue(Sub(f)
                                    selecao.txtMatricula.Text = "42"
                                    selecao.btnOK.PerformClick()
                                End Sub)
            ProgramaTeste.Clicar(selecao)
            ' Exactly one message: the one from the first OK.
            Assert.Equal("É necessário escolher uma matrícula.", p.Mensagens.Single())
            Assert.Equal(SelecaoControl.SelecaoFunc.ApenasUm, selecao.Selecao)
            ' Matrícula 42 is shown padded to six digits, as [000042].
            Assert.Equal("Apenas um funcionário [000042]", selecao.Text)
        End Using

        ' A database without employers: a name typed in the drop-down's search finds nothing, and no employer is chosen.
        Using p As New ProgramaTeste
            ' Here no employer rows are inserted before the database opens.
            p.Abrir()
            p.Respostas.Enqueue(Sub(f)
                                    p.Mdi.EmpregadorDropDown.txtPesquisa.Text = "MATRIZ"
                                    p.Mdi.EmpregadorDropDown.btnOK.PerformClick()
                                End Sub)
            ProgramaTeste.Clicar(p.Mdi.EmpregadorDropDown)
            ' A search that matches nothing raises no message box, and the drop-down shows
            ' "(nenhum)".
            Assert.Empty(p.Mensagens)
            Assert.Equal("(nenhum)", p.Mdi.EmpregadorDropDown.Text)
        End Using
    End Sub

    <Fact>
    Public Sub VisaoESelecaoDoIni_MontamANavegacaoDeEmpresasEFuncionarios()
        ' With iniciar:=False the INI values and employees can be written before Iniciar reads
        ' them; Ini points straight at Welralix.ini under Pasta, so it works this early.
        Using p As New ProgramaTeste(iniciar:=False)
            ProgramaBancoDadosTests.Empresas(p)
            ' The competence is ProgramaTeste's default, 3/1/2024. CARLOS is dismissed within
            ' March, DORA before it, and EVA has Atividade 2, so the Mostrar value filters among
            ' them.
            For Each f In {New With {.Matricula = 5, .Nome = "ZECA", .Atividade = 1, .DataRescisao = CType(Nothing, Date?)},
                           New With {.Matricula = 6, .Nome = "BIA", .Atividade = 1, .DataRescisao = CType(Nothing, Date?)},
                           New With {.Matricula = 7, .Nome = "CARLOS", .Atividade = 3, .DataRescisao = CType(#3/10/2024#, Date?)},
                           New With {.Matricula = 8, .Nome = "DORA", .Atividade = 3, .DataRescisao = CType(#12/1/2023#, Date?)},
                           New With {.Matricula = 9, .Nome = "EVA", .Atividade = 2, .DataRescisao = CType(Nothing, Date?)}}
                ' Inserir takes the column names from the anonymous type's properties, so the
                ' inferred names f.Matricula and the rest must match the table's columns.
                p.Inserir("Funcionarios", New With {.Empresa = 2, f.Matricula, f.Nome, f.Atividade, f.DataRescisao})
            Next
            ' Company name then employee name; active and dismissed from the competence on; the custom selection.
            p.Ini("Visão").GravarValorLong("Organização", 2 + 16)
            p.Ini("Visão").GravarValorLong("Mostrar", 1 + 4 + 8 + 16)
            p.Ini("Seleção").GravarValorLong("Tipo Seleção", 3)
            p.Ini("Seleção").GravarValorLong("Tipo Intervalo", 1)
            ' The custom list holds companies 2 and 3: the navigation starts on 2 and moves to 3
            ' below.
            p.Ini("Seleção").GravarValorString("Lista Empresas", "2,3")
            ' Iniciar is what reads the Visão and Seleção values just written.
            p.Iniciar()
            p.Abrir()

            Assert.Equal("EmpresaNome / Nome", p.Mdi.VisaoToolStripComboBox.Text)
            Assert.Equal("Seleção personalizada", p.Mdi.SelecaoToolStripComboBox.Text)
            Assert.Equal(2, gclsNavegacao.EmpresaCorrente)
            ' The rows come sorted by name; DORA (dismissed before March) and EVA (Atividade 2)
            ' are left out.
            Assert.Equal({"BIA", "CARLOS", "ZECA"}, CType(gclsNavegacao.TabelaFuncionarios, AdoNetRecordset).DataTableObject.Rows.Cast(Of DataRow).Select(Function(r) r("Nome")))
            ' The current matrícula, 6, is BIA's, the first row.
            Assert.Equal(6, gclsNavegacao.MatriculaCorrente)

            gclsNavegacao.Atualizar(ENavegacaoAtualizar.navEmpresaMoveNext)
            Assert.Equal(3, gclsNavegacao.EmpresaCorrente)
            ' Company 3 has no employees, so the table is empty after the move.
            Assert.Equal(0, gclsNavegacao.TabelaFuncionarios.RecordCount)

            ' Empresa corrente: the selection SQL takes the company the navigation is on.
            p.Ini("Seleção").GravarValorLong("Tipo Seleção", 1)
            ' This is the form's default instance; default instances belong to the thread, as the
            ' ProgramaTeste summary says.
            Dim combo = Global.eSocial.My.MyProject.Forms.frmComboSelecao
            ' AdmSelecao rebuilds the SQL from the Tipo Seleção 1 just written, so it takes
            ' company 3, where the navigation moved.
            combo.AdmSelecao(True)
            Assert.Equal("SELECT * FROM Funcionarios AS f WHERE f.Empresa=3", combo.SQLSelecao)
        End Using

        ' First run, no Visão in the INI: every status shown, DORA (dismissed before the competence) too, and that written.
        Using p As New ProgramaTeste(iniciar:=False)
            ProgramaBancoDadosTests.Empresas(p)
            p.Inserir("Funcionarios", New With {.Empresa = 1, .Matricula = 8, .Nome = "DORA", .Atividade = 3, .DataRescisao = #12/1/2023#})
            p.Iniciar()
            p.Abrir()

            ' The one employee, dismissed in December 2023, is still listed, because with no Visão
            ' in the INI every status is shown.
            Assert.Equal(1, gclsNavegacao.TabelaFuncionarios.RecordCount)
            ' The default that was written back is 1 + 2 + 4 = 7.
            Assert.Equal(1 + 2 + 4, p.Ini("Visão").ObterValorLong("Mostrar", 0))
        End Using
    End Sub

    <Fact>
    Public Sub Opcoes_CarregaRubricas_ValidaAcordoColetivo_EGuardaODissidio()
        ' Dissidio and DtEfeito are shared state; Finally puts them back even when an assert
        ' fails, so other tests see them unchanged.
        Dim dissidio = Opções.Dissidio, dtEfeito = Opções.DtEfeito
        Try
            Using p As New ProgramaTeste
                p.Inserir("Eventos", New With {.Codigo = 1, .Nome = "SALARIO"})
                p.Inserir("Eventos", New With {.Codigo = 20, .Nome = "DISSIDIO"})
                p.Abrir()
                ' A fresh OpçõesDissidio starts the grid with no months.
                Opções.Dissidio = New Opções.OpçõesDissidio
                ' The answers fill these while the dialog is open, and the asserts read them after
                ' it has closed.
                Dim opcoes As Opções = Nothing, rubricas As Integer, marcado As Boolean
                ' A month added as a user does: a click on the new row's month, 5 typed, Tab to its rubric, a click
                ' opens the combo, 020 is picked, Tab leaves the row.
                p.Respostas.Enqueue(Sub(f)
                                        ' The rubric combo's item count is checked at the end,
                                        ' where it must be 3.
                                        opcoes = CType(f, Opções)
                                        rubricas = CType(opcoes.ColunaCodRubrica.DataSource, IList).Count
                                        ' Keys from Teclar are handled by the dialog's loop only
                                        ' after the answer returns, so each Tab is its own answer
                                        ' and the 5 is already in the cell when the Tab comes.
                                        ProgramaTeste.ClicarCelula(opcoes.dgvDissidio, 0, 0)
                                        ProgramaTeste.Teclar(opcoes.dgvDissidio, "5")
                                    End Sub)
                p.Respostas.Enqueue(Sub(f) ProgramaTeste.Teclar(opcoes.dgvDissidio, "{TAB}"))
                p.Respostas.Enqueue(Sub(f)
                                        ProgramaTeste.ClicarCelula(opcoes.dgvDissidio, 1, 0)
                                        ' Index 2 picks rubric 20, as the saved month "5 20"
                                        ' shows.
                                        CType(opcoes.dgvDissidio.EditingControl, ComboBox).SelectedIndex = 2
                                        ProgramaTeste.Teclar(opcoes.dgvDissidio, "{TAB}")
                                    End Sub)
                ' OK without an agreement date gives the first message; the window stays open, so
                ' it takes the next answer.
                p.Respostas.Enqueue(Sub(f) opcoes.btnOK.PerformClick())
                p.Respostas.Enqueue(Sub(f)
                                        opcoes.dtpAcordoColetivo.Checked = True
                                        ' 4/10/2024 is after the competence 3/1/2024, which gives
                                        ' the second message.
                                        opcoes.dtpAcordoColetivo.Value = #4/10/2024#
                                        opcoes.btnOK.PerformClick()
                                    End Sub)
                p.Respostas.Enqueue(Sub(f)
                                        ' 2/10/2024 is before the competence, so OK is accepted
                                        ' and the dialog closes.
                                        opcoes.dtpAcordoColetivo.Value = #2/10/2024#
                                        opcoes.btnOK.PerformClick()
                                    End Sub)
                ' PerformClick returns only once the modal Options window closes, after the
                ' answers queued above.
                p.Mdi.OptionsToolStripMenuItem.PerformClick()
                ' Opened again, the saved agreement date comes back ticked and OK keeps it.
                p.Respostas.Enqueue(Sub(f)
                                        ' The second opening reads the checkbox before pressing
                                        ' OK.
                                        marcado = CType(f, Opções).dtpAcordoColetivo.Checked
                                        CType(f, Opções).btnOK.PerformClick()
                                    End Sub)
                p.Mdi.OptionsToolStripMenuItem.PerformClick()

                Assert.Equal(3, rubricas)
                ' Exactly these two messages, in this order.
                Assert.Equal({"É necessário informar a data do acordo coletivo.", "A data do acordo não pode ser maior do que a competência atual."}, p.Mensagens)
                Assert.True(marcado)
                Assert.True(opcoes.IsDisposed)
                ' One month row is kept: month 5 with rubric 20.
                Assert.Equal({"5 20"}, Opções.Dissidio.Meses.Select(Function(m) $"{m.Mes} {m.CodRubrica}"))
                Assert.True(Opções.Dissidio.TemDissidio)
                ' Only the date part is compared.
                Assert.Equal(#2/10/2024#, Opções.Dissidio.DtAcordoColetivo.Date)
            End Using
        Finally
            Opções.Dissidio = dissidio
            Opções.DtEfeito = dtEfeito
        End Try
    End Sub
End Class
