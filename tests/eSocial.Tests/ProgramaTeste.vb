Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' The program behind the licence check, for tests of its jobs: the main window with its Load (the licence check)
''' left unwired and MdiEsocial.Iniciar run (what Load does once the check passes), on a database file made from
''' Schema.sql and an INI of its own (MyApp.ArquivoIni under Pasta). The modal windows the jobs open are answered
''' from Respostas in order; message boxes are closed and their texts kept in Mensagens; any other window with no
''' answer queued is closed. Make and dispose it inside one test (forms and default instances belong to the thread).
''' </summary>
Friend Class ProgramaTeste
    Implements IDisposable

    Public ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Public ReadOnly ArquivoBd As String = Path.Combine(Pasta, "esocial.mdb")
    Public ReadOnly Mdi As New MdiEsocial
    Public ReadOnly Respostas As New Queue(Of Action(Of Form))
    Public ReadOnly Mensagens As New List(Of String)
    Private ReadOnly _xdg As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
    Private ReadOnly _path As String = Environment.GetEnvironmentVariable("PATH")
    Private ReadOnly _enderecos As String = Path.Combine(Pasta, "enderecos")
    Private WithEvents _timer As New Timer With {.Interval = 50}
    Private _respondida As Form

    ' xunit's test AppDomain has no entry assembly, which 004's IdeEvento reads: running an exe's Main in the domain
    ' sets one (the web-service stand-in's, which stops at once without arguments).
    Shared Sub New()
        Try
            AppDomain.CurrentDomain.ExecuteAssembly(GetType(EsocialWs.Servidor).Assembly.Location)
        Catch ex As IndexOutOfRangeException
        End Try
    End Sub

    ''' <summary>The folder of the web-service stand-in's test certificates, made and installed once (stubs/EsocialWs/make-certs.sh).</summary>
    Public Shared ReadOnly Certificados As New Lazy(Of String)(
        Function()
            Using certs = Process.Start(New ProcessStartInfo("bash", Path.Combine(Path.GetDirectoryName(GetType(ProgramaTeste).Assembly.Location), "make-certs.sh")) With {.UseShellExecute = False})
                certs.WaitForExit()
            End Using
            Return Path.Combine(Environment.GetEnvironmentVariable("HOME"), ".esocialws")
        End Function)

    ''' <summary>
    ''' Makes the database (Monitor.DataCorrente = competencia; Nothing keeps Schema.sql's) and, with iniciar, starts the
    ''' program (an INI or rows the start should see go in before Iniciar).
    ''' </summary>
    Public Sub New(Optional iniciar As Boolean = True, Optional competencia As Date? = #3/1/2024#)
        Directory.CreateDirectory(Path.Combine(Pasta, "Welralix"))
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Pasta)
        File.WriteAllBytes(ArquivoBd, {})
        Executar(File.ReadAllText(Path.Combine(Path.GetDirectoryName(GetType(ProgramaTeste).Assembly.Location), "Schema.sql")))
        If competencia.HasValue Then Executar("UPDATE Monitor SET DataCorrente = ?", competencia.Value)
        RemoveHandler Mdi.Load, DirectCast([Delegate].CreateDelegate(GetType(EventHandler), Mdi, "MdiEsocial_Load"), EventHandler)
        _timer.Start()
        If iniciar Then Me.Iniciar()
    End Sub

    Public Sub Iniciar()
        Mdi.Iniciar()
        For Each saida In {MyApp.PastaSaida, MyApp.PastaModelos, MyApp.PastaSistema}
            Directory.CreateDirectory(saida)
        Next
    End Sub

    ''' <summary>Runs SQL with ? parameters: on the program's connection while a database is open, else on the file.</summary>
    Public Function Executar(sql As String, ParamArray valores() As Object) As Integer
        Dim db = If(gclsBancoDados?.BancoDados, New AdoNetDatabase)
        If db.Connection Is Nothing Then db.OpenDatabase(DbHelper.JetConnStr(ArquivoBd))
        Using cmd = db.Connection.CreateCommand()
            cmd.CommandText = sql
            For Each valor In valores
                Dim p = cmd.CreateParameter()
                p.Value = valor
                cmd.Parameters.Add(p)
            Next
            Executar = cmd.ExecuteNonQuery()
        End Using
        If db IsNot gclsBancoDados?.BancoDados Then db.CloseDatabase()
    End Function

    ''' <summary>One row; the properties of valores name the columns, e.g. New With {.Empresa = 1, .Nome = "A"}.</summary>
    Public Sub Inserir(tabela As String, valores As Object)
        Dim campos = valores.GetType().GetProperties()
        Executar($"INSERT INTO {tabela} ({String.Join(", ", campos.Select(Function(c) c.Name))}) VALUES ({String.Join(", ", campos.Select(Function(c) "?"))})",
                 campos.Select(Function(c) c.GetValue(valores)).ToArray())
    End Sub

    ''' <summary>Opens the file as one named on the command line is opened, logging in (first login: Operador, no password).</summary>
    Public Function Abrir(Optional usuario As String = "Operador", Optional senha As String = "") As Boolean
        Respostas.Enqueue(Entrar(usuario, senha))
        Return gclsBancoDados.CarregaBancoDados(EOperacoesCarregaBD.cbdCompleto, ArquivoBd)
    End Function

    Public Shared Function Entrar(usuario As String, senha As String) As Action(Of Form)
        Return Sub(f)
                   Dim login = DirectCast(f, frmSenhaEntrada)
                   login.txtNomeUsuario.Text = usuario
                   login.txtSenhaUsuario.Text = senha
                   login.cmdOK.PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Ticks the employer (tree key: the CNPJ root) and its companies (all when none given) in the tool-strip
    ''' drop-down and presses OK.
    ''' </summary>
    Public Sub SelecionarEmpregador(raiz As String, ParamArray empresas() As Short)
        Dim controle = Mdi.EmpregadorDropDown
        Respostas.Enqueue(Sub(f)
                              Dim no = controle.trvEmpregadores.Nodes(raiz)
                              no.Checked = True
                              For Each empresa As TreeNode In no.Nodes
                                  If empresas.Length = 0 OrElse empresas.Contains(CType(empresa.Tag, EmpregadorEmpresas).CodEmpresa) Then empresa.Checked = True
                              Next
                              controle.btnOK.PerformClick()
                          End Sub)
        Clicar(controle)
    End Sub

    ''' <summary>Picks a file in the open/save dialog (Mono's FileDialog: its name box and Open button).</summary>
    Public Shared Function EscolherArquivo(caminho As String) As Action(Of Form)
        Return Sub(f)
                   Dim campo = Function(nome As String) GetType(FileDialog).GetField(nome, BindingFlags.NonPublic Or BindingFlags.Instance)
                   Dim dialogo = f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(c) GetType(CommonDialog).IsAssignableFrom(c.FieldType)).GetValue(f)
                   CType(campo("fileNameComboBox").GetValue(dialogo), ComboBox).Text = caminho
                   CType(campo("openSaveButton").GetValue(dialogo), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>A section of the program's INI (MyApp.ArquivoIni), also before Iniciar.</summary>
    Public Function Ini(secao As String) As CAdmINI
        Return New CAdmINI With {.NomeArquivo = Path.Combine(Pasta, "Welralix", "Welralix.ini"), .NomeSecao = secao}
    End Function

    ''' <summary>From now on the desktop's xdg-open is a script on PATH that writes down the addresses it gets (Enderecos).</summary>
    Public Sub AnotarEnderecos()
        File.WriteAllText(Path.Combine(Pasta, "xdg-open"), $"#!/bin/sh{vbLf}echo ""$1"" >> '{_enderecos}'{vbLf}")
        Process.Start("chmod", $"+x {Pasta}/xdg-open").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", Pasta & ":" & _path)
    End Sub

    ''' <summary>The addresses handed to xdg-open so far, once there are n of them (waiting up to 10 s).</summary>
    Public Function Enderecos(n As Integer) As String()
        Threading.SpinWait.SpinUntil(Function() File.Exists(_enderecos) AndAlso File.ReadAllLines(_enderecos).Length >= n, 10000)
        Return If(File.Exists(_enderecos), File.ReadAllLines(_enderecos), {})
    End Function

    Public Shared Sub Clicar(controle As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(controle, {EventArgs.Empty})
    End Sub

    ''' <summary>A left click in the middle of a grid's cell, as the mouse's button-down and button-up messages.</summary>
    Public Shared Sub ClicarCelula(grade As DataGridView, coluna As Integer, linha As Integer)
        Dim r = grade.GetCellDisplayRectangle(coluna, linha, False)
        For Each msg In {&H201, &H202}
            GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grade,
                {Message.Create(grade.Handle, msg, New IntPtr(If(msg = &H201, 1, 0)), New IntPtr((r.Y + r.Height \ 2) << 16 Or (r.X + r.Width \ 2)))})
        Next
    End Sub

    ''' <summary>
    ''' Keys in SendKeys' notation, queued as the keyboard's own (they reach the focused control) for the dialog's loop
    ''' to handle once the answer returns. SendKeys itself needs an active window, which Xvfb has not without a window manager.
    ''' </summary>
    Public Shared Sub Teclar(controle As Control, teclas As String)
        Const Interno = BindingFlags.NonPublic Or BindingFlags.Static
        GetType(SendKeys).GetMethod("Parse", Interno).Invoke(Nothing, {teclas})
        Dim fila = CType(GetType(SendKeys).GetField("keys", Interno).GetValue(Nothing), Collections.Queue)
        GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI").GetMethod("SendInput", Interno).Invoke(Nothing, {controle.Handle, fila})
        fila.Clear()
    End Sub

    ' A message box is closed; another modal window gets the next answer after this tick, so that the windows it
    ' opens in turn are answered too; a window the answer leaves open (or an answer that throws, kept in
    ' Mensagens) gets the next one, or is closed.
    Private Sub Responder() Handles _timer.Tick
        Dim janela = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
        If janela Is Nothing OrElse janela Is _respondida Then Return
        _respondida = janela
        RemoveHandler janela.VisibleChanged, AddressOf Fechada
        AddHandler janela.VisibleChanged, AddressOf Fechada
        Dim texto = janela.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If texto IsNot Nothing Then
            Mensagens.Add(CStr(texto.GetValue(janela)))
            janela.Close()
        ElseIf Respostas.Count > 0 Then
            Dim resposta = Respostas.Dequeue()
            janela.BeginInvoke(Sub()
                                   Try
                                       resposta(janela)
                                   Catch ex As Exception
                                       Mensagens.Add(ex.ToString())
                                   End Try
                                   If _respondida Is janela Then _respondida = Nothing
                               End Sub)
        Else
            janela.Close()
        End If
    End Sub

    Private Sub Fechada(sender As Object, e As EventArgs)
        If sender Is _respondida AndAlso Not _respondida.Visible Then _respondida = Nothing
    End Sub

    ''' <summary>Sair: FormClosing and FormClosed run (navigation closed, CBancoDados.Finalizar, MyApp.Terminate).</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Mdi.IsDisposed Then
            Mdi.Show()
            Mdi.Close()
        End If
        _timer.Dispose()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", _xdg)
        Environment.SetEnvironmentVariable("PATH", _path)
        Directory.Delete(Pasta, True)
    End Sub
End Class
