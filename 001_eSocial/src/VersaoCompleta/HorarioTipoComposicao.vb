' A two-member enum in the VersaoCompleta namespace, numbered from one.
Namespace VersaoCompleta
Public Enum HorarioTipoComposicao
    Semanal = 1
    Escala
End Enum
End Namespace
