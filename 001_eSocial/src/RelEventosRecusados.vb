''' <summary>
''' Report of the selected employer's events processed in a period that came back without a
''' receipt number (refused): the dialog of RelEventosAceitos with the other half of the split.
''' </summary>
Friend Class RelEventosRecusados
    Inherits RelEventosAceitos

    Public Sub New()
        MyBase.New()
        mAceitos = False
        Text = "Eventos recusados"
    End Sub

End Class
