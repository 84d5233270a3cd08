Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' The Ajuda menu behind the licence check (ProgramaTeste): sending the database asks the user's password first
''' (frmSenhaLgpd), then puts the path on the clipboard and hands the transfer page to the browser, as the help
''' items hand theirs; the update check downloads and starts the installer from the download stand-in the test starts.
''' </summary>
Public Class ProgramaAjudaTests

    Private Shared Function Senha(texto As String) As Action(Of Form)
        Return Sub(f)
                   DirectCast(f, frmSenhaLgpd).txtSenhaUsuario.Text = texto
                   DirectCast(f, frmSenhaLgpd).cmdOK.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub EnviarBanco_SenhaErradaOuVaziaRecusa_ACertaCopiaOCaminhoEAbreATransferencia()
        Using p As New ProgramaTeste
            p.AnotarEnderecos()
            p.Executar("UPDATE Monitor SET SenhaOper = ?", "oper")
            p.Abrir("Operador", "oper")
            Clipboard.SetText("nada")

            p.Respostas.Enqueue(Senha("errada"))
            p.Respostas.Enqueue(Senha(""))
            p.Mdi.EnviarBdToolStripMenuItem.PerformClick()
            Assert.Equal({"Senha inválida.", "Senha inválida."}, p.Mensagens)
            Assert.Equal("nada", Clipboard.GetText())

            p.Respostas.Enqueue(Senha("OPER"))
            p.Mdi.EnviarBdToolStripMenuItem.PerformClick()
            Assert.Equal(p.ArquivoBd, Clipboard.GetText())
            Assert.StartsWith("https://", p.Enderecos(1).Single())
            p.Mdi.AjudaDocManualEsocial.PerformClick()
            Assert.Equal("https://www.gov.br/esocial/pt-br/documentacao-tecnica/documentacao-tecnica", p.Enderecos(2).Last())
            Assert.Equal(2, p.Mensagens.Count)
        End Using
    End Sub

    <Fact>
    Public Sub VerificarAtualizacoes_SemServidorAvisa_BaixaEIniciaOInstalador_DaMesmaVersaoSoInicia_DaMaiorBaixaDeNovo()
        ' The installer stand-in (stubs/Atualizacoes) adds a line to its registro beside itself each time it runs.
        Dim registro = Path.Combine(Path.GetDirectoryName(GetType(ProgramaTeste).Assembly.Location), Instalador.Programa.Registro)
        Dim executado = Function()
                            Threading.SpinWait.SpinUntil(Function() File.Exists(registro) AndAlso File.ReadAllText(registro).EndsWith(vbLf), 20000)
                            Return File.ReadAllLines(registro).Single().TrimEnd()
                        End Function
        Dim local As String = Nothing
        File.Delete(registro)
        Try
            Using p As New ProgramaTeste
                p.Mdi.VerificarAtualizacoesToolStripMenuItem.PerformClick()
                Assert.StartsWith("Não foi possível baixar o instalador da internet.", p.Mensagens.Single())
                Assert.False(File.Exists(registro))
                Assert.Empty(Application.OpenForms.OfType(Of frmStatusProgresso))
                Assert.False(p.Mdi.IsDisposed)
            End Using
            Using New Atualizacoes.Servidor(New Uri(Configuration.ConfigurationManager.AppSettings("AtualizacoesUrl")).Port)
                ' No installer in the program's folder: it is downloaded there and started, and the program closes.
                Using p As New ProgramaTeste
                    p.Mdi.VerificarAtualizacoesToolStripMenuItem.PerformClick()
                    local = executado()
                    Assert.Equal(MyApp.PastaApp, Path.GetDirectoryName(local))
                    Assert.Equal(File.ReadAllBytes(GetType(Instalador.Programa).Assembly.Location), File.ReadAllBytes(local))
                    Assert.True(p.Mdi.IsDisposed)
                End Using
                ' The same version as the server's: started without a download.
                File.Delete(registro)
                File.SetLastWriteTime(local, #1/1/2020#)
                Using p As New ProgramaTeste
                    p.Mdi.VerificarAtualizacoesToolStripMenuItem.PerformClick()
                    Assert.Equal(local, executado())
                    Assert.Equal(#1/1/2020#, File.GetLastWriteTime(local))
                    Assert.Empty(p.Mensagens)
                    Assert.True(p.Mdi.IsDisposed)
                End Using
                ' A newer version with a part of more digits (10 against the installer's 2): downloaded again, then started.
                File.Delete(registro)
                File.WriteAllText(Path.Combine(Path.GetDirectoryName(GetType(Atualizacoes.Servidor).Assembly.Location), "UltimaVersaoInstalador.xml"), "<instalador versao=""10.0.0.0"" />")
                Using p As New ProgramaTeste
                    p.Mdi.VerificarAtualizacoesToolStripMenuItem.PerformClick()
                    Assert.Equal(local, executado())
                    Assert.NotEqual(#1/1/2020#, File.GetLastWriteTime(local))
                    Assert.True(p.Mdi.IsDisposed)
                End Using
            End Using
        Finally
            File.Delete(registro)
            If local IsNot Nothing Then File.Delete(local)
        End Try
    End Sub
End Class
