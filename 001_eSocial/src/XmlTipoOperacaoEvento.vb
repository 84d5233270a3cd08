''' <summary>
''' Operation kinds numbered one to seven; a default zero matches none.
''' </summary>
Friend Enum XmlTipoOperacaoEvento
    Inclusão = 1
    Alteração = 2
    Exclusão = 3
    AlteraçãoCadastral = 4
    AlteraçãoContratual = 5
    RegistroPreliminar = 6
    ExclusãoS3000 = 7
End Enum
