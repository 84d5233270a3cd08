Imports Welralix.Sped.Esocial

''' <summary>
''' Report of the selected employer's batches sent and not yet processed (Status 1), read as
''' LotesPendentesToolForm reads them, oldest first.
''' </summary>
Friend Class RelLotesPendentes

    Private Sub RelLotesPendentes_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dispose()
    End Sub

    Private Sub RelLotesPendentes_Load(sender As Object, e As EventArgs) Handles Me.Load
        txtEmpregador.Text = MyApp.EmpregadorSelecionado.ToString()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        MyApp.SetWaitCursor()

        Dim rpt As New CrystalHelper
        rpt.OpenReport(MyApp.CombinarPastaModelos("eSocial_LotesPendentes.rpt"))
        rpt.ChangeTablesLocation(MyApp.db.DatabasePathAndName, False)

        ' TipoEvento is the type of the batch's events; it stays empty when none is registered.
        Dim lotes As DataTable = RelatoriosHelper.Consultar(
            "SELECT lt.Id, lt.DataHoraRecepcao, lt.ProtocoloEnvio, lt.TransmissorNrInsc," &
            " (SELECT Min(ev.TipoEvento) FROM EsocialMsgEventos AS ev WHERE ev.IdEsocialMsgLote = lt.Id) AS TipoEvento" &
            " FROM EsocialMsgLotes AS lt WHERE lt.Ambiente = ? AND lt.EmpregadorNrInsc = ? AND lt.Status = 1" &
            " ORDER BY lt.DataHoraRecepcao",
            CInt(IdeEvento.Ambiente), MyApp.EmpregadorSelecionado.Empregador.NrInscricaoArquivo)

        If lotes.Rows.Count > 0 Then
            rpt.SetTableDataSource("eSocial_LotesPendentes_ttx", lotes)
            rpt.PreviewReport("Lotes pendentes", MyApp.MainForm)
        Else
            RelatoriosHelper.MsgImpressaoVazia()
        End If

        MyApp.ReleaseWaitCursor(False)
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Close()
    End Sub

End Class
