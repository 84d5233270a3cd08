''' <summary>
''' Jobs of the main window behind the licence check: open, close and exit a database file (CBancoDados,
''' frmSenhaEntrada/Security, the INI), through ProgramaTeste.
''' </summary>
Public Class ProgramaBancoDadosTests

    <Fact>
    Public Sub AbreComLinhaDeComando_EntraEMostraBarraDeStatusEEmpregadores()
        Using p As New ProgramaTeste
            p.Inserir("Empresas", New With {.Empresa = 1, .Nome = "MATRIZ", .TpInscEmpr = 1, .NrInscEmpr = "12345678000195", .NatJuridica = "206-2", .InicioAtividade = #1/1/2000#, .GrupoEsocial = 1, .Matriz = 1})
            Assert.True(p.Abrir())
            Assert.Equal(p.ArquivoBd, gclsBancoDados.CaminhoCompletoBD)
            Assert.Equal("OPERADOR", p.Mdi.ToolStripStatusLabel5.Text)
            Assert.Equal(1, p.Mdi.EmpregadorDropDown.trvEmpregadores.Nodes.Count)
            p.SelecionarEmpregador("12345678")
            Assert.Equal(1, MyApp.EmpregadorSelecionado.CodEmpresaRepresentante)
            Assert.Equal(1, gclsNavegacao.EmpresaCorrente)
            Assert.True(Windows.Forms.Application.OpenForms.OfType(Of ChdMensageria).Single().Visible)
            Assert.Equal("", String.Join("|", p.Mensagens))
        End Using
    End Sub
End Class
