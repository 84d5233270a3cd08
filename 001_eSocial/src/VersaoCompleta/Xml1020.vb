' Returns False with a message when the filter is empty. Otherwise it creates the table-event lote
' and calls GerarRegistro for each filter item in order, stopping at the first one that fails.
Imports Welralix.Sped.Esocial

Namespace VersaoCompleta
Partial Friend Class Xml1020 : Inherits XmlEventoBase


    Protected Overrides Function GerarXml() As Boolean

        If (mGuia.Filtro.Count = 0) Then
            mGuia.MsgRotinaCriacaoXml = "Nenhuma lotação tributária para enviar."
            Return False
        End If

        mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosTabela)

        For Each itemFiltro In mGuia.Filtro
            If (Not GerarRegistro(itemFiltro)) Then Return False
        Next

        Return True

    End Function

End Class
End Namespace
