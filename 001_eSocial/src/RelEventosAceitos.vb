''' <summary>
''' Report of the selected employer's events processed in a period that came back with a receipt
''' number (accepted). RelEventosRecusados lists those without one; the split is the one of
''' EventosEnviadosViewer.
''' </summary>
Friend Class RelEventosAceitos

    ''' <summary>
    ''' False in RelEventosRecusados.
    ''' </summary>
    Protected mAceitos As Boolean = True

    Private Sub RelEventosAceitos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dispose()
    End Sub

    Private Sub RelEventosAceitos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        dtpDe.Value = MyApp.Competencia.Data
        dtpAte.Value = Date.Today
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        MyApp.SetWaitCursor()

        Dim relatorio As String = If(mAceitos, "eSocial_EventosAceitos", "eSocial_EventosRecusados")
        Dim rpt As New CrystalHelper
        rpt.OpenReport(MyApp.CombinarPastaModelos(relatorio & ".rpt"))
        rpt.ChangeTablesLocation(MyApp.db.DatabasePathAndName, False)

        ' Production batches (Ambiente 1), as in EventosEnviadosViewer. Len(NULL) is NULL, so events
        ' with no receipt at all need the IS NULL test. The end of the period moves to 23:59:59 of the
        ' chosen day, so Between covers that whole day.
        Dim eventos As DataTable = RelatoriosHelper.Consultar(
            "SELECT ev.TipoEvento, ev.Competencia, ev.DescrRegistroWelralix, ev.DataHoraProcessamento, ev.NrRecibo, lt.ProtocoloEnvio" &
            " FROM EsocialMsgEventos AS ev INNER JOIN EsocialMsgLotes AS lt ON ev.IdEsocialMsgLote = lt.Id" &
            " WHERE lt.Ambiente = 1 AND lt.Status = 2 AND lt.EmpregadorNrInsc = ? AND ev.DataHoraProcessamento Between ? And ?" &
            If(mAceitos, " AND Len(ev.NrRecibo) > 0", " AND (Len(ev.NrRecibo) = 0 OR ev.NrRecibo IS NULL)") &
            " ORDER BY ev.TipoEvento, ev.DataHoraProcessamento DESC",
            MyApp.EmpregadorSelecionado.Empregador.NrInscricaoArquivo,
            dtpDe.Value.Date, dtpAte.Value.Date.AddDays(1).AddSeconds(-1))

        If eventos.Rows.Count > 0 Then
            rpt.SetTableDataSource(relatorio & "_ttx", eventos)
            rpt.PreviewReport(Text, MyApp.MainForm)
        Else
            RelatoriosHelper.MsgImpressaoVazia()
        End If

        MyApp.ReleaseWaitCursor(False)
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Close()
    End Sub

End Class
