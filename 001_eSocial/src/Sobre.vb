''' <summary>
''' About box: the program's name and version.
''' </summary>
Friend Class Sobre

    Private Sub Sobre_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblVersao.Text = String.Format("Versão {0}", Application.ProductVersion)
    End Sub

    Private Sub Sobre_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dispose()
    End Sub

End Class
