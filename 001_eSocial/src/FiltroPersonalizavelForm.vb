' Shows a modal grid in which the user picks records of one eSocial event type and edits their
' per-record fields before the caller continues. ExibirDialogo stores the guide and event type,
' and only then opens the form. Load uses that event type to choose which columns to build, then
' binds the guide's FiltroPersonalizavel list. A checkbox placed over the header of column 0
' selects or clears every row. For types below 1200, TabIniValid and TipoOperacao can be filled
' for all rows at once, either through a context menu or with Ctrl+V; both paths go through
' ColarTextoNaColunaToda.
Imports Welralix.Sped.Esocial

Friend Class FiltroPersonalizavelForm
    ''' <summary>
    ''' Set by ExibirDialogo before ShowDialog; Load and the counting code read its
    ''' FiltroPersonalizavel list, which is also the grid's data source.
    ''' </summary>
    Private mGuia As GuiaMensageriaEvento
    ''' <summary>
    ''' Starts as the guide's event type, but Load may switch it to S3000. Every later column and
    ''' copy decision reads this field, not mGuia.TipoEvento.
    ''' </summary>
    Private mTipoEvento As EsocialTipoEvento

    ''' <summary>
    ''' Created with the form, but sized and added to the grid's Controls only in Load. WithEvents
    ''' lets mHeaderCheckBox_Click handle it.
    ''' </summary>
    Private WithEvents mHeaderCheckBox As New CheckBox
    ''' <summary>
    ''' Stays Nothing unless Load builds the columns for a type below 1200. ColunaPodeSerCopiada
    ''' uses the same threshold, so the menu is only attached or used once it exists.
    ''' </summary>
    Private WithEvents mMenuCopiarColuna As ContextMenuStrip

    ''' <summary>
    ''' Entry for the Recibo combo: Codigo is the bound value (ValueMember) and Descricao is the
    ''' shown text (DisplayMember), taken from Eventos.ObterNome.
    ''' </summary>
    Private Class TipoEventoRegistroCombo
        Public Property Codigo As EsocialTipoEvento
        Public Property Descricao As String
        Public Sub New(codigo As EsocialTipoEvento)
            Me.Codigo = codigo
            Me.Descricao = Eventos.ObterNome(codigo)
        End Sub
    End Class

    Public Function ExibirDialogo(guia As GuiaMensageriaEvento) As Boolean
        mGuia = guia
        mTipoEvento = mGuia.TipoEvento
        ' Returns True only when the dialog closes with DialogResult.OK; any other result means
        ' False.
        Return Me.ShowDialog(MyApp.MainForm) = DialogResult.OK
    End Function

    Private Sub PosicionarHeaderCheckBox()
        ' Column 0's header cell (row index -1), clipped to the visible part of the grid.
        Dim rect As Rectangle = dgvFiltro.GetCellDisplayRectangle(0, -1, True)
        ' Centres the checkbox with integer division. For example, a 40x24 header rect at (0,0)
        ' with the 14x14 box gives x = (40-14)\2 = 13 and y = (24-14)\2 = 5.
        mHeaderCheckBox.Location = New Point(rect.X + (rect.Width - mHeaderCheckBox.Size.Width) \ 2, rect.Y + (rect.Height - mHeaderCheckBox.Size.Height) \ 2)
    End Sub

    Private Function ObterRow(rowIndex As Integer) As DataGridViewRow
        Return dgvFiltro.Rows(rowIndex)
    End Function

    Private Function ObterItemDaLinha(row As DataGridViewRow) As ItemFiltroPersonalizavel
        ' Every grid row is bound to an ItemFiltroPersonalizavel from the guide's list; DirectCast
        ' throws on any other bound type.
        Return DirectCast(row.DataBoundItem, ItemFiltroPersonalizavel)
    End Function

    ''' <summary>
    ''' Colours a row from its item. Unselected rows are white whatever their operation; selected
    ''' rows get a colour per TipoOperacao, and any operation not listed falls to Lavender.
    ''' </summary>
    Private Sub MudarCorLinha(row As DataGridViewRow)
        Dim item As ItemFiltroPersonalizavel

        item = ObterItemDaLinha(row)
        If item.Selecionado Then
            Select Case item.TipoOperacao

                Case XmlTipoOperacaoEvento.Alteração
                    row.DefaultCellStyle.BackColor = Color.Azure

                Case XmlTipoOperacaoEvento.Exclusão
                    row.DefaultCellStyle.BackColor = Color.LavenderBlush

                Case Else
                    row.DefaultCellStyle.BackColor = Color.Lavender

            End Select
        Else
            row.DefaultCellStyle.BackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Counts over the bound list rather than the grid rows and updates the total label. When
    ''' asked, it also syncs the header checkbox.
    ''' </summary>
    Private Sub ContarSelecionados(atualizarCheckBox As Boolean)
        Dim qtd As Integer
        Dim item As ItemFiltroPersonalizavel

        ' Before ExibirDialogo has set a guide there is nothing to count, and the label is left
        ' unchanged.
        If mGuia Is Nothing Then
            Return
        End If

        For Each item In mGuia.FiltroPersonalizavel
            If item.Selecionado Then
                qtd += 1
            End If
        Next
        lblTotal.Text = String.Format("Total de registros selecionados: {0} (de {1})", qtd, mGuia.FiltroPersonalizavel.Count)
        If atualizarCheckBox Then
            ' Handled apart so that an empty list (0 of 0) does not leave the header box checked
            ' through the equality below.
            If qtd = 0 Then
                mHeaderCheckBox.Checked = False
            Else
                ' Checked only when every record is selected. For example, 3 of 3 checks it and 2
                ' of 3 clears it.
                mHeaderCheckBox.Checked = (qtd = mGuia.FiltroPersonalizavel.Count)
            End If
        End If
    End Sub

    Private Function ColunaPodeSerCopiada(indiceColuna As Integer) As Boolean
        Dim nomeColuna As String

        ' Same threshold Load uses to build the copyable columns, so types from 1200 up never
        ' offer copying.
        If mTipoEvento >= 1200 Then
            Return False
        End If

        nomeColuna = dgvFiltro.Columns(indiceColuna).Name
        ' The two named cases have empty bodies, so they reach Return True; any other name returns
        ' False.
        Select Case nomeColuna
            Case "TabIniValid"
            Case "TipoOperacao"
            Case Else
                Return False
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Writes one value to a column in every row and returns whether the text was accepted. The
    ''' text is checked in full before any row is written, so rejected text leaves the column
    ''' unchanged.
    ''' </summary>
    Private Function ColarTextoNaColunaToda(coluna As DataGridViewColumn, texto As String) As Boolean
        Dim r As DataGridViewRow
        Dim indiceColuna As Integer = coluna.Index
        Dim nomeColuna As String = coluna.Name
        Dim terminarDeEditar As Boolean = False
        Dim enumOperacaoEvento As XmlTipoOperacaoEvento

        Select Case nomeColuna
            Case "TabIniValid"
                ' Accepts "YYYY-MM", e.g. "2018-03": length 7, year 2017 or later, a dash at
                ' position 4, and a month that Val reads as 1 to 12. Val gives 0 for non-numeric
                ' text, so "abcd-01" fails the year test.
                If texto.Length <> 7 Then
                    Return False
                End If
                If Val(texto.Substring(0, 4)) < 2017 Then
                    Return False
                End If
                If texto.Substring(4, 1) <> "-" Then
                    Return False
                End If
                If Val(texto.Substring(5)) = 0 OrElse Val(texto.Substring(5)) > 12 Then
                    Return False
                End If

            Case "TipoOperacao"
                ' The text must parse as an XmlTipoOperacaoEvento, for example "Alteração". The
                ' parsed enum is stored instead of the text.
                If Not [Enum].TryParse(texto, enumOperacaoEvento) Then
                    Return False
                End If
                ' Marks that the enum value must be stored and that rows need recolouring, because
                ' MudarCorLinha picks the colour from TipoOperacao.
                terminarDeEditar = True

            Case Else
                Return False
        End Select

        For Each r In dgvFiltro.Rows
            ' CObj gives both branches of If the common type Object, so the cell gets either the
            ' boxed enum or the raw text.
            r.Cells(indiceColuna).Value = If(terminarDeEditar, CObj(enumOperacaoEvento), texto)
            If terminarDeEditar Then
                MudarCorLinha(r)
            End If
        Next

        Return True
    End Function

    'INICIALIZAÇÃO DA TELA
    Private Sub FiltroPersonalizavel_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim codigoS3000 As String = Nothing

        ' Guards the index 0 read. The first record alone decides whether the whole grid is
        ' treated as an S-3000 deletion.
        If mGuia.FiltroPersonalizavel.Count > 0 Then
            If mGuia.FiltroPersonalizavel(0).TipoOperacao = XmlTipoOperacaoEvento.ExclusãoS3000 Then
                ' Switching the field here makes the column Select below build the S3000 layout
                ' instead of the guide's own type.
                mTipoEvento = EsocialTipoEvento.S3000
                codigoS3000 = " -> S-3000 - EXCLUSÃO"
            End If
        End If
        ' The label keeps the guide's own event description. codigoS3000 is Nothing unless a
        ' deletion was found, and formats as nothing.
        lblEvento.Text = String.Format("Evento: {0}{1}", Eventos.ObterDescricaoCompleta(mGuia.TipoEvento), codigoS3000)

        'Prepara a seleção/multiseleção
        mMenuCopiarColuna = Nothing

        ''DataGridView
        dgvFiltro.AutoGenerateColumns = False
        dgvFiltro.AutoSize = True
        dgvFiltro.EnableHeadersVisualStyles = False

        Dim textoColuna As DataGridViewTextBoxColumn
        Dim listaColuna As DataGridViewComboBoxColumn
        Dim checkColuna As DataGridViewCheckBoxColumn

        Select Case mTipoEvento

            Case Is < 1200 'Eventos não-periódicos
                'Cria o objeto de listagem
                mMenuCopiarColuna = New ContextMenuStrip
                ' Its single item is index 0, which mMenuCopiarColuna_Opening enables or disables.
                mMenuCopiarColuna.Items.Add("Copiar valor para todas as linhas")

                'Defini o que vai no grid
                textoColuna = New DataGridViewTextBoxColumn
                textoColuna.HeaderText = "Início validade"
                textoColuna.DataPropertyName = "TabIniValid"
                textoColuna.Name = "TabIniValid"
                textoColuna.ReadOnly = False
                textoColuna.Width = 110
                textoColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                ' Right-clicking this column's cells outside edit mode shows the copy menu;
                ' EditingControlShowing covers the edit box.
                textoColuna.ContextMenuStrip = mMenuCopiarColuna
                'Adiciona a coluna na fonte de dados
                dgvFiltro.Columns.Add(textoColuna)

                listaColuna = New DataGridViewComboBoxColumn
                listaColuna.HeaderText = "Operação"
                listaColuna.DataPropertyName = "TipoOperacao"
                listaColuna.Name = "TipoOperacao"
                ' Offers only these three operations. The cell stores the enum itself, which is
                ' the value MudarCorLinha compares.
                listaColuna.DataSource = {XmlTipoOperacaoEvento.Inclusão, XmlTipoOperacaoEvento.Alteração, XmlTipoOperacaoEvento.Exclusão}
                listaColuna.ReadOnly = False
                listaColuna.Width = 100
                listaColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                ' The drop-down arrow is not drawn while the cell is not being edited.
                listaColuna.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                listaColuna.ContextMenuStrip = mMenuCopiarColuna
                'Adiciona a coluna na fonte de dados
                dgvFiltro.Columns.Add(listaColuna)

                ' Extra FAP flag column only for S1005.
                If mTipoEvento = EsocialTipoEvento.S1005 Then
                    checkColuna = New DataGridViewCheckBoxColumn
                    checkColuna.HeaderText = "Enviar FAP"
                    checkColuna.DataPropertyName = "Tab1005EnviarFap"
                    checkColuna.Name = "Tab1005EnviarFap"
                    checkColuna.ReadOnly = False
                    checkColuna.Width = 70
                    checkColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                    'Adiciona a coluna na fonte de dados
                    dgvFiltro.Columns.Add(checkColuna)
                End If

                ' Read-only column shown only for S1010.
                If mTipoEvento = EsocialTipoEvento.S1010 Then
                    textoColuna = New DataGridViewTextBoxColumn
                    textoColuna.HeaderText = "Tabela Rubrica"
                    textoColuna.DataPropertyName = "TabRubrica"
                    textoColuna.Name = "TabRubrica"
                    textoColuna.ReadOnly = True
                    textoColuna.Width = 110
                    textoColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                    'Adiciona a coluna na fonte de dados
                    dgvFiltro.Columns.Add(textoColuna)
                End If

            ' These three types share the same layout: a read-only date, an editable receipt
            ' number and a correction flag.
            Case EsocialTipoEvento.S2210, EsocialTipoEvento.S2220, EsocialTipoEvento.S2240
                textoColuna = New DataGridViewTextBoxColumn
                textoColuna.HeaderText = "Data"
                textoColuna.DataPropertyName = "DataSst"
                textoColuna.Name = "DataSst"
                textoColuna.ReadOnly = True
                textoColuna.Width = 110
                textoColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                'Adiciona a coluna na fonte de dados
                dgvFiltro.Columns.Add(textoColuna)

                textoColuna = New DataGridViewTextBoxColumn
                textoColuna.HeaderText = "Número recibo"
                textoColuna.DataPropertyName = "NrReciboEvento"
                textoColuna.Name = "NrReciboEvento"
                textoColuna.ReadOnly = False
                textoColuna.Width = 260
                textoColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                'Adiciona a coluna na fonte de dados
                dgvFiltro.Columns.Add(textoColuna)

                checkColuna = New DataGridViewCheckBoxColumn
                checkColuna.HeaderText = "Retificação"
                checkColuna.DataPropertyName = "Retificacao"
                checkColuna.Name = "Retificacao"
                checkColuna.ReadOnly = False
                checkColuna.Width = 70
                checkColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                'Adiciona a coluna na fonte de dados
                dgvFiltro.Columns.Add(checkColuna)

            Case EsocialTipoEvento.S2230 'Afastamento temporário
                listaColuna = New DataGridViewComboBoxColumn
                listaColuna.HeaderText = "Data início afastamento"
                listaColuna.DataPropertyName = "DataIniAfastamentoStr"
                ' The Name differs from the bound property. DataBindingComplete finds the cell by
                ' this Name to give each row its own date list.
                listaColuna.Name = "DataIniAfastamento"
                ' No column-level DataSource is set; values are matched against the Display member
                ' of the per-row list set in DataBindingComplete.
                listaColuna.ValueMember = "Display"
                listaColuna.ReadOnly = False
                listaColuna.Width = 110
                listaColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                listaColuna.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                'Adiciona a coluna na fonte de dados
                dgvFiltro.Columns.Add(listaColuna)

                listaColuna = New DataGridViewComboBoxColumn
                listaColuna.HeaderText = "Data fim afastamento"
                listaColuna.DataPropertyName = "DataFimAfastamentoStr"
                listaColuna.Name = "DataFimAfastamento"
                listaColuna.ValueMember = "Display"
                listaColuna.ReadOnly = False
                listaColuna.Width = 110
                listaColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                listaColuna.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                'Adiciona a coluna na fonte de dados
                dgvFiltro.Columns.Add(listaColuna)

                textoColuna = New DataGridViewTextBoxColumn
                textoColuna.HeaderText = "Número recibo"
                textoColuna.DataPropertyName = "NrReciboEvento"
                textoColuna.Name = "NrReciboEvento"
                textoColuna.ReadOnly = False
                textoColuna.Width = 260
                textoColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                'Adiciona a coluna na fonte de dados
                dgvFiltro.Columns.Add(textoColuna)

                checkColuna = New DataGridViewCheckBoxColumn
                checkColuna.HeaderText = "Retificação"
                checkColuna.DataPropertyName = "Retificacao"
                checkColuna.Name = "Retificacao"
                checkColuna.ReadOnly = False
                checkColuna.Width = 70
                checkColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                'Adiciona a coluna na fonte de dados
                dgvFiltro.Columns.Add(checkColuna)

            Case EsocialTipoEvento.S2200 'admissão/ingresso do trabalhador, retorno de afastamento
                textoColuna = New DataGridViewTextBoxColumn
                textoColuna.HeaderText = "Número recibo (S-2190 ou S-2200 a ser retificado)"
                textoColuna.DataPropertyName = "NrReciboEvento"
                textoColuna.Name = "NrReciboEvento"
                textoColuna.ReadOnly = False
                textoColuna.Width = 260
                textoColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                'Adiciona a coluna na fonte de dados
                dgvFiltro.Columns.Add(textoColuna)

                listaColuna = New DataGridViewComboBoxColumn
                listaColuna.HeaderText = "Recibo"
                listaColuna.DataPropertyName = "OrigemRecibo"
                listaColuna.Name = "OrigemRecibo"
                ' TipoEventoRegistroCombo(Nothing) gets code 0 and acts as the blank choice. The
                ' other two entries tie the receipt to the event types shown.
                listaColuna.DataSource = {New TipoEventoRegistroCombo(Nothing),
                                          New TipoEventoRegistroCombo(EsocialTipoEvento.InicioNaoPeriodicos),
                                          New TipoEventoRegistroCombo(EsocialTipoEvento.S2200)}
                listaColuna.DisplayMember = "Descricao"
                listaColuna.ValueMember = "Codigo"
                listaColuna.ReadOnly = False
                listaColuna.Width = 60
                listaColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                listaColuna.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                'Adiciona a coluna na fonte de dados
                dgvFiltro.Columns.Add(listaColuna)

                checkColuna = New DataGridViewCheckBoxColumn
                checkColuna.HeaderText = "Retificação"
                checkColuna.DataPropertyName = "Retificacao"
                checkColuna.Name = "Retificacao"
                checkColuna.ReadOnly = False
                checkColuna.Width = 70
                checkColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                'Adiciona a coluna na fonte de dados
                dgvFiltro.Columns.Add(checkColuna)

            Case EsocialTipoEvento.InicioNaoPeriodicos,
                 EsocialTipoEvento.S2299, EsocialTipoEvento.S2399,
                 EsocialTipoEvento.InicioPeriodicos,
                 EsocialTipoEvento.S1210

                textoColuna = New DataGridViewTextBoxColumn
                textoColuna.HeaderText = "Número recibo"
                textoColuna.DataPropertyName = "NrReciboEvento"
                textoColuna.Name = "NrReciboEvento"
                textoColuna.ReadOnly = False
                textoColuna.Width = 260
                textoColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                'Adiciona a coluna na fonte de dados
                dgvFiltro.Columns.Add(textoColuna)

                checkColuna = New DataGridViewCheckBoxColumn
                checkColuna.HeaderText = "Retificação"
                checkColuna.DataPropertyName = "Retificacao"
                checkColuna.Name = "Retificacao"
                checkColuna.ReadOnly = False
                checkColuna.Width = 70
                checkColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                'Adiciona a coluna na fonte de dados
                dgvFiltro.Columns.Add(checkColuna)

            Case EsocialTipoEvento.S3000 'Exclusão de outros eventos
                textoColuna = New DataGridViewTextBoxColumn
                textoColuna.HeaderText = "Número recibo evento"
                textoColuna.DataPropertyName = "NrReciboEvento"
                textoColuna.Name = "NrReciboEvento"
                textoColuna.ReadOnly = False
                textoColuna.Width = 200
                textoColuna.SortMode = DataGridViewColumnSortMode.NotSortable
                'Adiciona a coluna na fonte de dados
                dgvFiltro.Columns.Add(textoColuna)

        End Select

        'Parametriza o checkbox do cabeçalho
        mHeaderCheckBox.Size = New Size(14, 14)
        mHeaderCheckBox.BackColor = Color.Transparent
        mHeaderCheckBox.Padding = New Padding(0)
        mHeaderCheckBox.Margin = New Padding(0)
        mHeaderCheckBox.Text = Nothing
        'Adiciona o checkbox ao datagrid
        dgvFiltro.Controls.Add(mHeaderCheckBox)

        'Posiona o checkbox do cabeçalho
        PosicionarHeaderCheckBox()

        'Binding
        dgvFiltro.DataSource = mGuia.FiltroPersonalizavel

        'Ajusta as linhas
        ContarSelecionados(True)

    End Sub

    Private Sub dgvFiltro_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvFiltro.CellValueChanged
        ' Column 0 holds the selection flag, so a change there recolours the row and recounts. A
        ' change in column 4 only recolours.
        If e.ColumnIndex = 0 Then
            MudarCorLinha(ObterRow(e.RowIndex))
            ContarSelecionados(True)
        ElseIf e.ColumnIndex = 4 Then
            MudarCorLinha(ObterRow(e.RowIndex))
        End If
    End Sub

    Private Sub dgvFiltro_ColumnHeadersHeightChanged(sender As Object, e As EventArgs) Handles dgvFiltro.ColumnHeadersHeightChanged
        ' The header rect moves when header height or column 0's width changes, so the box is
        ' recentred on both.
        PosicionarHeaderCheckBox()
    End Sub

    Private Sub dgvFiltro_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles dgvFiltro.ColumnWidthChanged
        If e.Column.Name = "Selecionado" Then
            PosicionarHeaderCheckBox()
        End If
    End Sub

    Private Sub dgvFiltro_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvFiltro.CurrentCellDirtyStateChanged
        ' Commits a toggled checkbox at once, so CellValueChanged fires on the click rather than
        ' when the cell loses focus.
        If dgvFiltro.CurrentCell.ColumnIndex = 0 AndAlso dgvFiltro.IsCurrentCellDirty Then
            'Confirma o checkbox na primeira coluna como uma modificação bem-sucedida no DataGridView.
            dgvFiltro.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub dgvFiltro_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles dgvFiltro.DataBindingComplete
        Dim r As DataGridViewRow

        For Each r In dgvFiltro.Rows
            ' S2230 rows each carry their own list of start and end dates, so the combo cells get
            ' per-row data sources instead of a shared one.
            If mTipoEvento = EsocialTipoEvento.S2230 Then
                Dim item As ItemFiltroPersonalizavel
                Dim cellIniAfast As DataGridViewComboBoxCell
                Dim cellFimAfast As DataGridViewComboBoxCell

                item = ObterItemDaLinha(r)
                cellIniAfast = DirectCast(r.Cells("DataIniAfastamento"), DataGridViewComboBoxCell)
                cellFimAfast = DirectCast(r.Cells("DataFimAfastamento"), DataGridViewComboBoxCell)

                cellIniAfast.DataSource = item.DataIniAfastamentoLista
                cellFimAfast.DataSource = item.DataFimAfastamentoLista

            End If
            ' Runs for every type, so rows get their initial colours after each binding.
            MudarCorLinha(r)
        Next
    End Sub

    Private Sub mHeaderCheckBox_Click(sender As Object, e As EventArgs) Handles mHeaderCheckBox.Click
        Dim r As DataGridViewRow
        Dim marcado As Boolean

        ' By the time Click fires, the box has already toggled, so Checked is the new state to
        ' apply.
        marcado = mHeaderCheckBox.Checked
        For Each r In dgvFiltro.Rows
            ' Each write raises CellValueChanged on column 0, which recolours the row and recounts
            ' the selection.
            r.Cells(0).Value = marcado
        Next
        ' Reloads the current cell's editor so it shows the value just written instead of the old
        ' one.
        dgvFiltro.RefreshEdit()
    End Sub

    Private Sub dgvFiltro_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvFiltro.CellFormatting
        ' The Recibo combo shows the event's name, as its DisplayMember does (Mono otherwise formats the cell through the
        ' enum's converter, which refuses 0, no event).
        If dgvFiltro.Columns(e.ColumnIndex).Name <> "OrigemRecibo" Then Return
        ' Converts the stored code to the enum and shows its name; a Nothing value converts as 0,
        ' the same code as the blank combo entry.
        e.Value = Eventos.ObterNome(CType(e.Value, EsocialTipoEvento))
        e.FormattingApplied = True
    End Sub

    Private Sub dgvFiltro_KeyUp(sender As Object, e As KeyEventArgs) Handles dgvFiltro.KeyUp
        Dim r As DataGridViewRow
        Dim coluna As DataGridViewColumn
        Dim indiceColuna As Integer
        Dim nomeColuna As String

        ' Column-wide actions need exactly one whole, editable column selected.
        If dgvFiltro.SelectedColumns.Count <> 1 OrElse
           dgvFiltro.SelectedColumns(0).ReadOnly Then
            Return
        End If

        coluna = dgvFiltro.SelectedColumns(0)
        indiceColuna = coluna.Index
        nomeColuna = coluna.Name

        ' Space on the Retificacao column sets every row to the inverse of the first row. For
        ' example, a first row False makes all rows True.
        If e.KeyCode = Keys.Space And nomeColuna = "Retificacao" Then
            'Inverte o valor do primeiro registro
            Dim valor As Boolean

            valor = Not CBool(dgvFiltro.Rows(0).Cells(indiceColuna).Value)
            'Copia o valor para as demais linhas
            For Each r In dgvFiltro.Rows
                r.Cells(indiceColuna).Value = valor
            Next
        ElseIf e.Control AndAlso e.KeyCode = Keys.V Then
            If Not Clipboard.ContainsText() Then
                Return
            End If
            ' Pasted text goes through the same checks as the copy menu; text the column rejects
            ' does nothing.
            If Not ColarTextoNaColunaToda(coluna, Clipboard.GetText()) Then
                Return
            End If
            dgvFiltro.RefreshEdit()
        End If
    End Sub

    Private Sub dgvFiltro_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvFiltro.ColumnHeaderMouseClick
        ' Commits any pending cell edit before the header click changes the selection.
        dgvFiltro.EndEdit()
    End Sub

    Private Sub dgvFiltro_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles dgvFiltro.EditingControlShowing
        ' Replaces the edit box's own menu with the copy menu, so the copy option stays available
        ' while a copyable cell is being edited.
        If ColunaPodeSerCopiada(dgvFiltro.CurrentCell.ColumnIndex) Then
            e.Control.ContextMenuStrip = mMenuCopiarColuna
        End If
    End Sub

    Private Sub dgvFiltro_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvFiltro.CellMouseDown
        ' Right-click makes the clicked cell the only selected cell, which is the single selected
        ' cell that ItemClicked requires.
        If e.Button = MouseButtons.Right AndAlso e.RowIndex >= 0 AndAlso ColunaPodeSerCopiada(e.ColumnIndex) Then
            dgvFiltro.ClearSelection()
            dgvFiltro.CurrentCell = dgvFiltro.Item(e.ColumnIndex, e.RowIndex)
            dgvFiltro.CurrentCell.Selected = True
        End If
    End Sub

    Private Sub mMenuCopiarColuna_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles mMenuCopiarColuna.ItemClicked
        Dim coluna As DataGridViewColumn
        Dim celula As DataGridViewCell

        ' Ending the edit first puts any typed text into the cell value, so the copy uses the text
        ' that was typed.
        If dgvFiltro.IsCurrentCellInEditMode Then
            dgvFiltro.EndEdit()
        End If

        If dgvFiltro.SelectedCells.Count <> 1 Then
            Return
        End If

        celula = dgvFiltro.SelectedCells(0)
        coluna = dgvFiltro.Columns(celula.ColumnIndex)
        If Not ColunaPodeSerCopiada(coluna.Index) Then
            Return
        End If

        ' Copies the cell's value to every row, checked like pasted text. The returned flag is not
        ' needed here.
        ColarTextoNaColunaToda(coluna, CStr(celula.Value))
    End Sub

    Private Sub mMenuCopiarColuna_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles mMenuCopiarColuna.Opening
        ' Copying needs exactly one source cell, so the item is greyed out for any other
        ' selection.
        mMenuCopiarColuna.Items.Item(0).Enabled = (dgvFiltro.SelectedCells.Count = 1)
    End Sub
End Class
