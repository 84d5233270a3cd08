' Lists eSocial events sent in production batches for the selected employer, filtered by
' acceptance state, event type, processing date range and optionally one employee registration
' number. The filter button builds one SQL query from the option controls and binds the result to
' the grid. Once binding completes, each row receives a file name derived from its batch protocol
' and event type. Selecting exactly one row enables the details button, which double-click and
' Enter also trigger, opening a dialog with the row's event Id. On load, the form closes itself
' when no employer is selected.
Imports Welralix.Sped.Esocial

Public Class EventosEnviadosViewer

    ''' <summary>
    ''' Resolves the registration number typed in txtMatricula to a FuncionarioID within the
    ''' selected companies, returning 0 when no row matches; Val turns non-numeric text into 0.
    ''' </summary>
    Private Function ObterFuncionarioId() As Integer
        Dim dRecordset As AdoNetRecordset
        Dim sEmpresas As String
        Dim sFilterEmpresa As String
        Dim sFilterFuncionarios As String
        Dim nFuncId As Integer = 0

        sEmpresas = String.Join(",", MyApp.EmpregadorSelecionado.ListaEmpresasSelecionadas)
        sFilterEmpresa = $" WHERE Empresa IN ({sEmpresas})"
        ' Rows whose Atividade is Ativo must also satisfy the DataRescisao expression that
        ' DbHelper builds for the current competence month; any other Atividade passes through the
        ' True branch.
        sFilterFuncionarios = $" AND IIf(Atividade={CInt(Atividade.Ativo)}," & $" {DbHelper.AnoMesToDbString("DataRescisao", MyApp.Competencia.AnoMes)}, True)"

        dRecordset = MyApp.db.ExecuteDataSet($"SELECT FuncionarioID FROM Funcionarios" & sFilterEmpresa & sFilterFuncionarios & $" AND Matricula = {Val(txtMatricula.Text)}", True)
        If (Not dRecordset.EOF()) Then
            nFuncId = dRecordset("FuncionarioID")
        End If

        Return nFuncId
    End Function

    Private Function ObterItemDaLinha(row As DataGridViewRow) As DataRowView
        Return (DirectCast(row.DataBoundItem, DataRowView))
    End Function

    Private Sub EventosEnviadosViewer_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub

    Private Sub EventosEnviadosViewer_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not EmpregadorHelper.EmpregadorSelecionado() Then
            Me.Close()
            Exit Sub
        End If

        Dim eventos As IEnumerable(Of Integer) = [Enum].GetValues(GetType(EsocialTipoEvento)).Cast(Of Integer)
        ' Only enum codes from 1000 up to 4999 reach the combo; for example, 1200 is kept, while a
        ' code of 5000 or above is dropped.
        Dim eventosNaoTabelados As List(Of Integer) = (From evento As Integer In eventos Where ((evento >= 1000) And (evento < 5000))).ToList
        cboEvento.DataSource = eventosNaoTabelados

        With DirectCast(MyApp.MainForm, MdiEsocial)
            ' When the main form has a single employee selected, the registration filter is preset
            ' to that employee.
            If .SelecaoDropDown.Selecao = SelecaoControl.SelecaoFunc.ApenasUm Then
                optMatricula.Checked = True
                txtMatricula.Text = .SelecaoDropDown.MatriculaSelecionada.ToString
            End If
        End With

        dtpDe.Value = MyApp.Competencia.Data
        dtpAte.Value = Date.Today

        ' The button stays off until SelectionChanged sees exactly one selected row.
        btnDetalhes.Enabled = False
    End Sub

    Private Sub btnAplicarFiltro_Click(sender As Object, e As EventArgs) Handles btnAplicarFiltro.Click
        Dim dRecordset As AdoNetRecordset
        Dim sFilterEstadoEventos As String
        Dim sFilterEventos As String = Nothing
        Dim sFilterFuncionarios As String = Nothing
        Dim nAmbiente As Integer
        Dim dataIni, dataFim As DateTime

        ' Tabela EsocialMsgLotes
        nAmbiente = 1   ' Produção

        ' An event counts as accepted when it has a non-empty receipt number; otherwise it must
        ' have an empty or null receipt.
        If (optEstadoAceitos.Checked) Then
            sFilterEstadoEventos = " AND Len(ev.NrRecibo) > 0"
        Else
            sFilterEstadoEventos = " AND (Len(ev.NrRecibo) = 0 OR ev.NrRecibo IS NULL)"
        End If

        If (optEventosEscolher.Checked) Then
            sFilterEventos = $" AND ev.TipoEvento = {CInt(Val(cboEvento.Text))}"
        End If

        dataIni = dtpDe.Value
        dataFim = dtpAte.Value
        ' This moves the upper bound to the last second of the chosen day, so Between includes
        ' events processed that day; a value of midnight on the 10th becomes 23:59:59 on the 10th.
        dataFim = dataFim.AddDays(1).AddSeconds(-1)

        If (optMatricula.Checked) Then
            ' An unmatched registration yields id 0 here.
            sFilterFuncionarios = $" AND ev.IdRegistroWelralix = {ObterFuncionarioId()}"

            If (Not optEventosEscolher.Checked) Then
                ' With an employee filter but no specific event chosen, only types 1200 and above
                ' are listed, and 3000 is excluded.
                sFilterEventos = $" AND ev.TipoEvento >= {1200}" & $" AND ev.TipoEvento <> {3000}"
            End If
        End If

        MyApp.SetWaitCursor()
        ' Only batches with Ambiente 1 and Status 2 for the employer's inscription number are
        ' read, with single quotes doubled. Results are sorted by event type, then newest
        ' processing first.
        dRecordset = MyApp.db.ExecuteDataSet("SELECT ev.Id, ev.TipoEvento, ev.Competencia, ev.IdRegistroWelralix, ev.DescrRegistroWelralix, ev.DataHoraProcessamento, ev.NrRecibo, lt.ProtocoloEnvio FROM EsocialMsgEventos AS ev INNER JOIN EsocialMsgLotes AS lt ON ev.IdEsocialMsgLote = lt.Id" &
                                           $" WHERE lt.Ambiente = {nAmbiente}" &
                                           $" AND lt.Status = {2}" &
                                           $" AND lt.EmpregadorNrInsc = '{MyApp.EmpregadorSelecionado.Empregador.NrInscricaoArquivo.Replace("'", "''")}'" &
                                           $" AND ev.DataHoraProcessamento Between {DbHelper.DateTimeToDBString(dataIni)} And {DbHelper.DateTimeToDBString(dataFim)}" &
                                           sFilterEstadoEventos &
                                           sFilterEventos &
                                           sFilterFuncionarios &
                                           " ORDER BY ev.TipoEvento, ev.DataHoraProcessamento DESC, ev.NrRecibo DESC", True, Nothing)

        ' An empty result is still bound, which clears the grid.
        If (dRecordset.RecordCount() = 0) Then
            MsgBox("Não há eventos para o filtro corrente.")
        End If

        ' The grid shows only its designer-defined columns, including ColRaizArquivo, which
        ' DataBindingComplete fills.
        dgvEventos.AutoGenerateColumns = False
        dgvEventos.DataSource = dRecordset.DataTableObject
        MyApp.ReleaseWaitCursor(False)
    End Sub

    Private Sub dgvEventos_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEventos.CellContentDoubleClick
        ' Clicks on the header row, which has index -1, are ignored.
        If (e.RowIndex < 0) Then Exit Sub
        btnDetalhes.PerformClick()
    End Sub

    Private Sub dgvEventos_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvEventos.DataBindingComplete
        Dim row As DataGridViewRow
        Dim rowView As DataRowView

        For Each row In dgvEventos.Rows
            ' A última linha do grid não possui identificação, por algum motivo
            If row.DataBoundItem Is Nothing Then
                Continue For
            End If

            rowView = ObterItemDaLinha(row)
            With DirectCast(row.Cells("ColRaizArquivo"), DataGridViewTextBoxCell)
                ' The file name is built by Eventos.MontarNomeArquivoXml from the row's
                ' ProtocoloEnvio and TipoEvento, with "{}" as the third argument.
                .Value = Eventos.MontarNomeArquivoXml(CStr(rowView("ProtocoloEnvio")), CType(CInt(rowView("TipoEvento")), EsocialTipoEvento), "{}")
            End With
        Next
    End Sub

    Private Sub dgvEventos_Enter(sender As Object, e As EventArgs) Handles dgvEventos.Enter
        ' While the grid has focus, the form's Enter key opens details; Leave restores the filter
        ' button as the default.
        Me.AcceptButton = btnDetalhes
    End Sub

    Private Sub dgvEventos_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvEventos.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            btnDetalhes.PerformClick()
            ' Marking the key as handled keeps the grid from also processing Enter itself.
            e.Handled = True
        End If
    End Sub

    Private Sub dgvEventos_Leave(sender As Object, e As EventArgs) Handles dgvEventos.Leave
        Me.AcceptButton = btnAplicarFiltro
    End Sub

    Private Sub dgvEventos_SelectionChanged(sender As Object, e As EventArgs) Handles dgvEventos.SelectionChanged
        btnDetalhes.Enabled = (dgvEventos.SelectedRows.Count = 1)
    End Sub

    Private Sub btnDetalhes_Click(sender As Object, e As EventArgs) Handles btnDetalhes.Click
        Dim rowView As DataRowView
        Dim eventosEnviadosDetalhes As EventosEnviadosDetalhes

        ' Double-click and Enter reach this handler through PerformClick, so the single-row rule
        ' is checked again here.
        If (dgvEventos.SelectedRows.Count <> 1) Then Exit Sub

        With dgvEventos.SelectedRows(0)
            rowView = ObterItemDaLinha(dgvEventos.SelectedRows(0))

            eventosEnviadosDetalhes = New EventosEnviadosDetalhes()
            ' The dialog receives the event's Id column from EsocialMsgEventos.
            eventosEnviadosDetalhes.ExibirDialogo(CInt(rowView("Id")))
        End With
    End Sub

End Class
