''' <summary>
''' Follows the same round trip as S1299Personalizado but with a different flag set: there is no
''' evtAqProd, and the sixth ByRef flag, transDctfWeb, is bound to chkDctfWeb. The flags preset the
''' checkboxes before the modal dialog owned by the main form, only an OK result writes them back,
''' and the return value is True only for OK.
''' </summary>
Public Class S1299Personalizado_vS1

    Public Overloads Function ExibirDialogo(ByRef evtRemun As Boolean, ByRef evtPgtos As Boolean, ByRef evtComProd As Boolean, ByRef evtContratAvNP As Boolean,
                                            ByRef evtInfoComplPer As Boolean, ByRef transDctfWeb As Boolean) As Boolean

        chkEvtRemun.Checked = evtRemun
        chkEvtPgtos.Checked = evtPgtos
        chkEvtComProd.Checked = evtComProd
        chkEvtContratAvNP.Checked = evtContratAvNP
        chkEvtInfoComplPer.Checked = evtInfoComplPer
        chkDctfWeb.Checked = transDctfWeb

        Dim result = Me.ShowDialog(MyApp.MainForm)

        If result = DialogResult.OK Then
            evtRemun = chkEvtRemun.Checked
            evtPgtos = chkEvtPgtos.Checked
            evtComProd = chkEvtComProd.Checked
            evtContratAvNP = chkEvtContratAvNP.Checked
            evtInfoComplPer = chkEvtInfoComplPer.Checked
            transDctfWeb = chkDctfWeb.Checked
        End If

        Return result = DialogResult.OK

    End Function

End Class
