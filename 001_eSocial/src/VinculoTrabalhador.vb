''' <summary>
''' Holds six plain properties and no logic: integer and Short fields plus two Date values.
''' </summary>
Friend Class VinculoTrabalhador
    Public Property FuncId As Integer
    Public Property Empresa As Short
    Public Property Matricula As Integer
    Public Property CategTrabalhador As Integer
    Public Property DtAdmissao As Date
    Public Property DtRescisao As Date

End Class
