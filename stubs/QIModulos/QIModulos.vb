' Stand-in for modules of the suite that are not part of this program (database converter QIBDConv,
' new-database wizard QIAssistNovoBD): only the types the code names; it calls no member of them.
Namespace QIBDConv
    Friend Interface IConversorEspecifico
    End Interface

    Friend Class CConversao
    End Class
End Namespace

Namespace QIAssistNovoBD
    Friend Class AssistNovoBD
    End Class
End Namespace
