''' <summary>
''' Asks the password of the database user logged in before an action that hands personal data on
''' (LGPD). The password is checked by Security.Autenticar, as at login.
''' </summary>
Friend Class frmSenhaLgpd

    ''' <summary>
    ''' Shows the action and asks the password; True only once it is confirmed. With no database
    ''' open there is no user to ask, so it returns False.
    ''' </summary>
    Public Shared Function VerificarSenha(acao As String) As Boolean
        If MyApp.db Is Nothing OrElse MainShared.gUser Is Nothing Then
            MsgBox("É necessário abrir um banco de dados.", MsgBoxStyle.Exclamation)
            Return False
        End If
        Using dialogo As New frmSenhaLgpd
            dialogo.lblAcao.Text = acao
            dialogo.txtNomeUsuario.Text = MainShared.gUser.NomeUsuario
            Return dialogo.ShowDialog(MyApp.MainForm) = DialogResult.OK
        End Using
    End Function

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If MainShared.gUser.Autenticar(MainShared.gUser.NomeUsuario, txtSenhaUsuario.Text) Then
            DialogResult = DialogResult.OK
        Else
            MsgBox("Senha inválida.", MsgBoxStyle.Critical)
            txtSenhaUsuario.Text = Nothing
            txtSenhaUsuario.Focus()
        End If
    End Sub

End Class
