Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' The Ajuda menu behind the licence check (ProgramaTeste): sending the database asks the user's password first
''' (frmSenhaLgpd), then puts the path on the clipboard and hands the transfer page to the browser, as the help
''' items hand theirs; the update check, with the maker's server out of reach, ends in its own message.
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
    Public Sub VerificarAtualizacoes_SemServidor_TerminaNaMensagemDeQueNaoBaixouOInstalador()
        Using p As New ProgramaTeste
            p.Mdi.VerificarAtualizacoesToolStripMenuItem.PerformClick()
            Assert.StartsWith("Não foi possível baixar o instalador da internet.", p.Mensagens.Single())
            Assert.False(File.Exists(MyApp.CombinarPastaApp("InstaladorGalsaVia.exe")))
            Assert.Empty(Application.OpenForms.OfType(Of frmStatusProgresso))
            Assert.False(p.Mdi.IsDisposed)
        End Using
    End Sub
End Class
