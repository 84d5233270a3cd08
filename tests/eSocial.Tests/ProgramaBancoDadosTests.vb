Imports System.Windows.Forms

''' <summary>
''' The main window's database jobs behind the licence check (ProgramaTeste): open (start-up INI, Arquivo > Abrir,
''' recent files, command line) with the database login, close and exit, and what refuses a database.
''' </summary>
Public Class ProgramaBancoDadosTests

    ''' <summary>
    ''' Seeds three companies sharing every other column; the two whose NrInscEmpr starts with
    ''' 12345678 end up as one node in the employer tree, so the tree shows two roots, as the
    ''' start-up test checks.
    ''' </summary>
    Friend Shared Sub Empresas(p As ProgramaTeste)
        For Each e In {New With {.Empresa = 1, .Nome = "MATRIZ", .NrInscEmpr = "12345678000195", .Matriz = 1},
                       New With {.Empresa = 2, .Nome = "FILIAL", .NrInscEmpr = "12345678000276", .Matriz = 0},
                       New With {.Empresa = 3, .Nome = "OUTRA", .NrInscEmpr = "11222333000181", .Matriz = 1}}
            p.Inserir("Empresas", New With {e.Empresa, e.Nome, .TpInscEmpr = 1, e.NrInscEmpr, .NatJuridica = "206-2", .InicioAtividade = #1/1/2000#, .GrupoEsocial = 1, e.Matriz})
        Next
    End Sub

    <Fact>
    Public Sub AbreNaInicializacaoPeloIni_CriaUsuariosDoMonitorEEntra()
        ' The Monitor row as Schema.sql ships it (its competence, March 2024, shown in the status bar).
        Using p As New ProgramaTeste(iniciar:=False, competencia:=Nothing)
            Empresas(p)
            ' Passwords are stored lowercase, while the login below types OPER, so that login
            ' passes only if the password check ignores case.
            p.Executar("UPDATE Monitor SET SenhaGer = ?, SenhaOper = ?", "ger", "oper")
            ' The MRU entry "1" is the database the start-up opens, so Iniciar runs only after it
            ' and the queued login are in place.
            p.Ini("MRU").GravarValorString("1", p.ArquivoBd)
            p.Respostas.Enqueue(ProgramaTeste.Entrar("Operador", "OPER"))
            p.Iniciar()

            Assert.Equal({p.ArquivoBd, "CORRENTE", Format(#3/1/2024#, "MMMM/yyyy"), "OPERADOR"},
                         {p.Mdi.ToolStripStatusLabel2.Text, p.Mdi.ToolStripStatusLabel3.Text, p.Mdi.ToolStripStatusLabel4.Text, p.Mdi.ToolStripStatusLabel5.Text})
            ' The Administrador user in Usuarios takes its password from Monitor's SenhaGer, which
            ' is how the Monitor users show up in the Usuarios table.
            Assert.Equal("ger", MyApp.db.ExecuteScalar("SELECT SenhaUsuario FROM Usuarios WHERE NomeUsuario = 'Administrador'"))
            Assert.Equal("Operador", p.Ini("Login").ObterValorString("User", ""))
            ' Node names are the first eight digits of NrInscEmpr, in order, so 11222333 comes
            ' before 12345678.
            Assert.Equal({"11222333", "12345678"}, p.Mdi.EmpregadorDropDown.trvEmpregadores.Nodes.Cast(Of TreeNode).Select(Function(n) n.Name))
            Assert.True(Application.OpenForms.OfType(Of ChdMensageria).Single().Visible)
            Assert.Equal(1, gclsNavegacao.EmpresaCorrente)
            Assert.Empty(p.Mensagens)
        End Using
    End Sub

    <Fact>
    Public Sub AbrePeloDialogo_PelosRecentes_EPelaLinhaDeComando()
        Using p As New ProgramaTeste
            Empresas(p)
            ' Answers are taken from the queue in the order the dialogs appear: the file chooser
            ' first, then the login.
            p.Respostas.Enqueue(ProgramaTeste.EscolherArquivo(p.ArquivoBd))
            p.Respostas.Enqueue(ProgramaTeste.Entrar("Operador", ""))
            p.Mdi.AbrirMenuItem.PerformClick()
            Assert.Equal(p.ArquivoBd, MyApp.db.DatabasePathAndName)
            Assert.Equal(p.ArquivoBd, p.Ini("MRU").ObterValorString("1", ""))

            p.Mdi.FecharMenuItem.PerformClick()
            p.Respostas.Enqueue(ProgramaTeste.Entrar("Operador", ""))
            ' The first recent item is the path that the Abrir above wrote to MRU "1".
            p.Mdi.RecentesMenuItem.DropDownItems(0).PerformClick()
            Assert.Equal(p.ArquivoBd, MyApp.db.DatabasePathAndName)

            p.Mdi.FecharMenuItem.PerformClick()
            p.Respostas.Enqueue(ProgramaTeste.Entrar("Operador", ""))
            ' The command-line path still needs the queued login and reports success as True.
            Assert.True(gclsBancoDados.ProcessaLinhaDeComando(p.ArquivoBd))
            Assert.Equal(p.ArquivoBd, MyApp.db.DatabasePathAndName)
            Assert.Empty(p.Mensagens)
        End Using
    End Sub

    <Fact>
    Public Sub FechaESai_GravaOIniComoFinalizar()
        Using p As New ProgramaTeste
            Empresas(p)
            p.Abrir()
            p.Mdi.FecharMenuItem.PerformClick()
            Assert.Null(MyApp.db)
            Assert.Equal("", p.Mdi.ToolStripStatusLabel2.Text)
            Assert.Empty(p.Mdi.EmpregadorDropDown.trvEmpregadores.Nodes)
            Assert.Empty(Application.OpenForms.OfType(Of ChdMensageria))
            ' With no database open, the event menu is disabled.
            Assert.False(p.Mdi.EventosMenu.Enabled)

            p.Mdi.SairMenuItem.PerformClick()
            Assert.True(p.Mdi.IsDisposed)
            ' The default of -1 separates a missing key from a written 0; closing before Sair
            ' leaves 1.
            Assert.Equal(1, p.Ini("CBancoDados").ObterValorLong("NaoAbrirNaInicializacao", -1))
        End Using
    End Sub

    <Fact>
    Public Sub Recusa_SenhaErrada_OutraVersao_ArquivoAusenteDosRecentes()
        Using p As New ProgramaTeste
            p.Respostas.Enqueue(ProgramaTeste.Entrar("Operador", "errada"))
            ' A failed login returns False and leaves one message, so the later messages are at
            ' indexes 1 and 2.
            Assert.False(gclsBancoDados.CarregaBancoDados(EOperacoesCarregaBD.cbdCompleto, p.ArquivoBd))
            Assert.Equal("Usuário não cadastrado ou senha inválida.", p.Mensagens.Single())

            ' Version 1138 is refused as needing conversion and 1140 as newer than the program, so
            ' each gives its own message.
            For Each versao In {"1138", "1140"}
                p.Executar("UPDATE Monitor SET Versao = ?", versao)
                Assert.False(p.Abrir())
            Next
            Assert.Contains("precisa ser convertido", p.Mensagens(1))
            Assert.StartsWith("Versão do banco de dados maior", p.Mensagens(2))
            Assert.Null(MyApp.db)

            ' The recent entry points to a file that does not exist, and CarregaBDPeloINI(True) is
            ' called before the recent item is clicked.
            p.Ini("MRU").GravarValorString("1", p.ArquivoBd & ".nao")
            gclsBancoDados.CarregaBDPeloINI(True)
            p.Mdi.RecentesMenuItem.DropDownItems(0).PerformClick()
            Assert.Equal($"O banco de dados '{p.ArquivoBd}.nao' não existe ou não está disponível no momento.", p.Mensagens(3))
            Assert.Null(MyApp.db)
        End Using
    End Sub
End Class
