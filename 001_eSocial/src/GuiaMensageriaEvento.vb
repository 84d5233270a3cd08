Imports Welralix.Sped
Imports Welralix.Sped.Esocial

Partial Friend Class GuiaMensageriaEvento

  ''' <summary>
  ''' The transmitter of the batch is the holder of the transmission certificate; its person type
  ''' (Juridica 1, Fisica 2) is the inscription type (CNPJ 1, CPF 2).
  ''' </summary>
  Private Function ObterTransmissor() As IdePessoa
    Return New IdePessoa(CShort(GerenciadorCertificados.Transmissor.TipoPessoa), GerenciadorCertificados.Transmissor.NrInscricao)
  End Function

End Class
