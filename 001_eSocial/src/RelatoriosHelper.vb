Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports Welralix.Sped
Imports System.Net.Http.Headers
Imports System.IO.Compression
Imports Welralix.Badges
Imports eSocial.XmlFunctionHelpers

Public Class RelatoriosHelper
    ''' <summary>
    ''' Call when the current selection has nothing to print; the box only informs.
    ''' </summary>
    Public Shared Sub MsgImpressaoVazia()
        MsgBox("Não há nada para ser impresso na seleção atual.", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Runs a report query on the open database, its values passed as parameters (one ? each, in
    ''' order), and returns the rows as the table handed to the report.
    ''' </summary>
    Friend Shared Function Consultar(sql As String, ParamArray valores() As Object) As DataTable
        Dim cmd = MyApp.db.Connection.CreateCommand()
        cmd.CommandText = sql
        For Each valor In valores
            Dim parametro = cmd.CreateParameter()
            parametro.Value = valor
            cmd.Parameters.Add(parametro)
        Next
        Dim adaptador = MyApp.db.ProviderFactory.CreateDataAdapter()
        adaptador.SelectCommand = cmd
        Dim tabela As New DataTable
        adaptador.Fill(tabela)
        Return tabela
    End Function

End Class
