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

End Class
