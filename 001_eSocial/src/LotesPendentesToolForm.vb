' Shows eSocial message batches of a given status for the current environment and selected
' employer in a grid. The user ticks each batch and picks whether to query or discard it.
' ExibirLotes fills mLista, binds it and shows the form modally, and grid events keep row colours
' and the selected count in step with the bound items. On OK, discard choices are written to the
' database at once, while query choices are only gathered into IdsSelecionados for the caller to
' read after ShowDialog returns.
Imports Welralix.Sped.Esocial

Public Class LotesPendentesToolForm
    Friend Enum AcaoLotePendente
        Consultar
        Descartar
    End Enum

    Friend Class ItemLote
        Public Property Selecionado As Boolean
        Public Property IdLote As Integer
        Public Property Data As Date
        Public Property Evento As String
        Public Property ProtocoloEnvio As String
        Public Property Transmissor As String
        Public Property Acao As AcaoLotePendente
    End Class

    ''' <summary>
    ''' Bound directly as the grid's DataSource, so committed ticks and combo picks land on these
    ''' items, which btnOK_Click later reads.
    ''' </summary>
    Private mLista As New List(Of ItemLote)
    ''' <summary>
    ''' Filled by btnOK_Click with the Ids of ticked batches whose action is Consultar, and emptied
    ''' by Cancel.
    ''' </summary>
    Public IdsSelecionados As New List(Of Integer)


    Public Sub ExibirLotes()
        mLista.Clear()

        ' Single quotes in the employer number are doubled before it is embedded in the SQL text,
        ' and rows come oldest first by reception time.
        Dim rs As AdoNetRecordset = db.ExecuteDataSet($"SELECT Id, DataHoraRecepcao, ProtocoloEnvio, TransmissorNrInsc FROM EsocialMsgLotes" & $" WHERE Ambiente = {IdeEvento.Ambiente}" & $" AND EmpregadorNrInsc = '{Replace(MyApp.EmpregadorSelecionado.Empregador.NrInscricaoArquivo, "'", "''")}'" & $" AND Status = {1}" & $" ORDER BY DataHoraRecepcao")


        While Not rs.EOF
            ' One extra query per batch takes the event type of a single message in it. When the
            ' scalar comes back Nothing, the label falls back to "Não registrado".
            Dim tipoEvento As Object = db.ExecuteScalar($"SELECT TOP 1 TipoEvento FROM EsocialMsgEventos WHERE IdEsocialMsgLote = {rs("Id")}")

            Dim item As New ItemLote
            item.IdLote = CInt(rs("Id"))
            item.Data = CDate(rs("DataHoraRecepcao"))
            If tipoEvento Is Nothing Then
                item.Evento = $"Não registrado"
            Else
                ' For example, a TipoEvento of 1200 gives "S-1200".
                item.Evento = $"S-{tipoEvento}"
            End If
            item.ProtocoloEnvio = CStr(rs("ProtocoloEnvio"))
            item.Transmissor = CStr(rs("TransmissorNrInsc"))

            ' A batch received within the last month starts ticked with Consultar. One received 40
            ' days ago starts unticked with Descartar preselected.
            If item.Data > Now.AddMonths(-1) Then
                item.Selecionado = True
                item.Acao = AcaoLotePendente.Consultar
            Else
                item.Selecionado = False
                item.Acao = AcaoLotePendente.Descartar
            End If

            mLista.Add(item)

            rs.MoveNext()
        End While

        ' The combo column offers both enum values, so it can show and store each item's Acao.
        Acao.DataSource = {
            AcaoLotePendente.Consultar,
            AcaoLotePendente.Descartar
        }

        dgvFiltro.AutoGenerateColumns = False
        dgvFiltro.AutoSize = True
        dgvFiltro.EnableHeadersVisualStyles = False
        dgvFiltro.DataSource = mLista

        ' The count is set once here because CellValueChanged only refreshes it on later tick
        ' edits.
        ContarSelecionados()

        ' Blocks until the form closes, so IdsSelecionados is settled when this returns.
        Me.ShowDialog(MyApp.MainForm)
    End Sub

    Private Function ObterRow(rowIndex As Integer) As DataGridViewRow
        Return dgvFiltro.Rows(rowIndex)
    End Function

    Private Function ObterItemDaLinha(row As DataGridViewRow) As ItemLote
        Return CType(row.DataBoundItem, ItemLote)
    End Function

    ''' <summary>
    ''' Mudar cor da linha pelo dado da coluna Acao
    ''' </summary>
    Private Sub MudarCorLinha(row As DataGridViewRow)
        ' Reads the bound item rather than the cell, so colours follow only committed values.
        Dim itemLote As ItemLote = ObterItemDaLinha(row)

        ' Unticked rows stay white whatever their action, and ticked rows take one colour per
        ' action.
        If itemLote.Selecionado Then
            Select Case itemLote.Acao
                Case AcaoLotePendente.Consultar
                    row.DefaultCellStyle.BackColor = Color.Lavender
                Case AcaoLotePendente.Descartar
                    row.DefaultCellStyle.BackColor = Color.LavenderBlush
            End Select
        Else
            row.DefaultCellStyle.BackColor = Color.White
        End If
    End Sub

    Private Sub ContarSelecionados()
        If mLista Is Nothing Then Exit Sub

        Dim total As Integer
        For Each itemLote In mLista
            If itemLote.Selecionado Then total += 1
        Next

        lblTotal.Text = $"Total de registros selecionados: {total} (de {mLista.Count})"
    End Sub

    ''' <summary>
    ''' Commits checkbox and combo edits at once so CellValueChanged fires on the click, not when
    ''' the cell is left. A change to Descartar is undone if the batch was received under 6 hours
    ''' ago. Mono raises no CurrentCellDirtyStateChanged (nor sets IsCurrentCellDirty): there the
    ''' tick box's click and the combo's pick run it, and a cell is dirty while its edit differs.
    ''' </summary>
    Private Sub dgvFiltro_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvFiltro.CurrentCellDirtyStateChanged, dgvFiltro.CellContentClick
        ' Nothing is done when the edited value equals the stored one, which also stops the extra
        ' event routes from committing or warning twice.
        If Equals(dgvFiltro.CurrentCell.EditedFormattedValue, dgvFiltro.CurrentCell.FormattedValue) Then Exit Sub

        Dim colIndex As Integer = dgvFiltro.CurrentCell.ColumnIndex
        If colIndex = Me.Selecionado.Index Then
            dgvFiltro.CommitEdit(DataGridViewDataErrorContexts.Commit)

        ElseIf colIndex = Me.Acao.Index Then
            If CStr(dgvFiltro.CurrentCell.EditedFormattedValue) = AcaoLotePendente.Descartar.ToString Then
                ' Age is measured from the row's Data cell. A batch received 4.5 hours ago gives
                ' TotalHours 4.5, which is below 6, so the pick is cancelled and the item keeps
                ' its old action.
                Dim span As TimeSpan = Now.Subtract(CDate(dgvFiltro.CurrentRow.Cells(Me.Data.Index).Value))
                If span.TotalHours < 6 Then
                    MsgBox("Não é permitido descartar um lote que tenha sido enviado há menos de 6 horas.", MsgBoxStyle.Exclamation)
                    dgvFiltro.CancelEdit()
                    Exit Sub
                End If
            End If
            dgvFiltro.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ' The Ação combo's pick runs the rule above (Mono's grid is not told of it).
    Private Sub dgvFiltro_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvFiltro.EditingControlShowing
        ' Removing before adding keeps a single subscription when the same editing control is
        ' shown again.
        RemoveHandler CType(e.Control, ComboBox).SelectionChangeCommitted, AddressOf dgvFiltro_CurrentCellDirtyStateChanged
        AddHandler CType(e.Control, ComboBox).SelectionChangeCommitted, AddressOf dgvFiltro_CurrentCellDirtyStateChanged
    End Sub

    Private Sub dgvFiltro_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFiltro.CellValueChanged
        ' A row index below zero is the header row, so it is ignored.
        If e.RowIndex < 0 Then Exit Sub

        Dim colIndex As Integer = e.ColumnIndex

        ' Only a tick change alters the count, while an action change only recolours the row.
        If colIndex = Me.Selecionado.Index Then
            MudarCorLinha(ObterRow(e.RowIndex))
            ContarSelecionados()

        ElseIf colIndex = Me.Acao.Index Then
            MudarCorLinha(ObterRow(e.RowIndex))

        End If
    End Sub

    Private Sub dgvFiltro_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvFiltro.DataBindingComplete
        For Each row As DataGridViewRow In dgvFiltro.Rows
            MudarCorLinha(row)
        Next
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Commits any edit still open, so a last tick or pick reaches mLista before it is read.
        dgvFiltro.CommitEdit(DataGridViewDataErrorContexts.Commit)

        ' Cleared first so that pressing OK more than once does not duplicate Ids.
        IdsSelecionados.Clear()
        For Each itemLote As ItemLote In mLista
            If itemLote.Selecionado Then
                Select Case itemLote.Acao
                    Case AcaoLotePendente.Consultar
                        IdsSelecionados.Add(itemLote.IdLote)

                    Case AcaoLotePendente.Descartar
                        ' Each ticked Descartar batch is updated by its own statement as soon as
                        ' OK is pressed.
                        db.ExecuteNonQuery($"UPDATE EsocialMsgLotes SET Status = {3}" &
                        $" WHERE Id = {itemLote.IdLote}")

                End Select
            End If
        Next
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        ' Leaves the caller no batches to query; discards are only written by OK.
        IdsSelecionados.Clear()
    End Sub
End Class
