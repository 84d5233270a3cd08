' Builds tax-allocation (lotação tributária) table events. An empty filter sets a message and
' returns False; otherwise a table-event batch is created and GerarRegistro runs for each item
' until one fails.
Namespace VersaoSimplificada
  Partial Friend Class Xml1020 : Inherits XmlEventoBase
    Public Sub New()
      ' Parte I
      ' Tabela de Lotações Tributárias
    End Sub

    Protected Overrides Function GerarXml() As Boolean
      ' evento: tabLotacao

      If mGuia.Filtro.Count = 0 Then
        mGuia.MsgRotinaCriacaoXml = "Nenhuma lotação tributária para enviar."
        Return False
      End If

      mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosTabela)

      For Each item As ItemFiltro In mGuia.Filtro
        If Not GerarRegistro(item) Then Return False
      Next
      Return True
    End Function
  End Class

End Namespace
