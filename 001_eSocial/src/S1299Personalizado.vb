''' <summary>
''' Presets six checkboxes from the caller's ByRef flags, then shows the form modally with the
''' application's main form as owner. Only an OK result copies the checkbox states back into those
''' flags; any other result leaves them exactly as passed. Returns True only for OK, which tells the
''' caller whether the flags were refreshed from the form.
''' </summary>
Public Class S1299Personalizado

    Public Overloads Function ExibirDialogo(ByRef evtRemun As Boolean, ByRef evtPgtos As Boolean, ByRef evtAqProd As Boolean, ByRef evtComProd As Boolean,
                                            ByRef evtContratAvNP As Boolean, ByRef evtInfoComplPer As Boolean) As Boolean

        chkEvtRemun.Checked = evtRemun
        chkEvtPgtos.Checked = evtPgtos
        chkEvtAqProd.Checked = evtAqProd
        chkEvtComProd.Checked = evtComProd
        chkEvtContratAvNP.Checked = evtContratAvNP
        chkEvtInfoComplPer.Checked = evtInfoComplPer

        Dim result = Me.ShowDialog(MyApp.MainForm)

        If result = DialogResult.OK Then
            evtRemun = chkEvtRemun.Checked
            evtPgtos = chkEvtPgtos.Checked
            evtAqProd = chkEvtAqProd.Checked
            evtComProd = chkEvtComProd.Checked
            evtContratAvNP = chkEvtContratAvNP.Checked
            evtInfoComplPer = chkEvtInfoComplPer.Checked
        End If

        Return result = DialogResult.OK

    End Function

End Class
