Imports System.ComponentModel

Friend Class Opções

#Region "Código específico de Opções"
    ''' <summary>
    ''' Shared, so the choices persist across dialog instances for the life of the process.
    ''' </summary>
    Public Shared DtAlteracao As Date = System.DateTime.Today

    Public Shared DtEfeitoUsarTabela As Boolean = True
    Public Shared DtEfeito As Date = Date.MinValue

    Public Shared Dissidio As New OpçõesDissidio()
#End Region

#Region "Camada para gerarmos XML com dissídio"
    Friend Class OpçõesDissidio
        Public Property TemDissidio As Boolean
        Public Property DtAcordoColetivo As Date

        Public Property Meses As List(Of OpçõesDissidioMes) = New List(Of OpçõesDissidioMes)()
    End Class

    Friend Class OpçõesDissidioMes
        Public Property Mes As Integer
        Public Property CodRubrica As Short
    End Class
#End Region

#Region "Campos auxiliares para a grid"

    Private Class RubricaGrid
        Public Property CodRubrica As Short
        Public Property CodNomeRubrica As String
        Public Property NomeRubrica As String
    End Class

    Private mRubricas As New List(Of RubricaGrid)
#End Region

#Region "Métodos de inicialização da tela"

    Private Sub Opções_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' A form shown with ShowDialog is not disposed on close; its results live in the Shared
        ' fields, not in the controls.
        Me.Dispose()
    End Sub

    Private Sub Opções_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Datas
        dtpAlteracao.Value = DtAlteracao

        optDtEfeitoUsarTabela.Checked = DtEfeitoUsarTabela
        optDtEfeitoManual.Checked = Not DtEfeitoUsarTabela

        dtpEfeito.Enabled = optDtEfeitoManual.Checked
        If Not TemData(DtEfeito) Then DtEfeito = New Date(MyApp.Competencia.Ano, 1, 1)
        dtpEfeito.Value = DtEfeito

        ' Acordo Coletivo
        If TemData(Dissidio.DtAcordoColetivo) Then
            dtpAcordoColetivo.Value = Dissidio.DtAcordoColetivo
            ' Setting Value ticks the box on Windows only; Mono leaves it as it was.
            dtpAcordoColetivo.Checked = True
        Else
            dtpAcordoColetivo.Value = Date.Today
            dtpAcordoColetivo.Checked = False
        End If

        ' The effect-date frame only applies to a collective agreement, so it follows the
        ' agreement checkbox.
        fraDtEfeito.Enabled = dtpAcordoColetivo.Checked

        ' Eventos
        Dim rs = MyApp.db.ExecuteDataSet("SELECT Codigo, Format(Codigo, '000') & ' - ' & Nome AS CodigoNome, Nome FROM Eventos ORDER BY Codigo", True, Nothing)
        mRubricas = rs.DataTableObject.Rows.Cast(Of DataRow)().
                    Select(Function(row) New RubricaGrid() With {
                                                        .CodRubrica = CShort(row("Codigo")),
                                                        .CodNomeRubrica = CStr(row("CodigoNome")),
                                                        .NomeRubrica = CStr(row("Nome"))
                                                    }).ToList()
        ' Index 0 with code 0 gives a month kept without a rubric (CodRubrica 0) a matching combo
        ' item instead of a value the list lacks.
        mRubricas.Insert(0, New RubricaGrid() With {.CodRubrica = 0, .CodNomeRubrica = "Nenhum evento selecionado", .NomeRubrica = ""})

        ColunaCodRubrica.DisplayMember = "CodNomeRubrica"
        ColunaCodRubrica.ValueMember = "CodRubrica"
        ' Must match the Short type of OpçõesDissidioMes.CodRubrica so bound values compare equal
        ' to the ValueMember.
        ColunaCodRubrica.ValueType = GetType(Short)
        ColunaCodRubrica.DataSource = mRubricas

        ' Meses de dissídio: the grid holds its own rows, read back into Dissidio.Meses on OK; the month
        ' column keeps the Integer type of OpçõesDissidioMes.Mes. (Bound to a list, Mono's grid adds two
        ' items for each new row and throws when a typed row is left. The form's BindingContext is made
        ' here: made by the first rubric combo opened, it rebinds the grid under Mono, ending that edit.)
        ColunaMes.ValueType = GetType(Integer)
        dgvDissidio.BindingContext = BindingContext
        For Each mes In Dissidio.Meses
            dgvDissidio.Rows.Add(mes.Mes, mes.CodRubrica)
        Next
    End Sub

#End Region

#Region "Métodos de OK e Cancel"

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' Cleared first so every Exit Sub below keeps the dialog open; OK is set at the end, once the
        ' checks pass (Mono closes a modal form as soon as DialogResult is set).
        Me.DialogResult = Windows.Forms.DialogResult.None

        ' Datas
        DtAlteracao = dtpAlteracao.Value

        ' Tabela x Manual
        DtEfeitoUsarTabela = optDtEfeitoUsarTabela.Checked
        ' Data escolhida
        DtEfeito = dtpEfeito.Value

        ' Acordo coletivo
        Dim existeAcordo As Boolean = dtpAcordoColetivo.Checked
        ' The grid's rows (not the new row) become Dissidio.Meses; an empty cell counts as 0. A rubric
        ' cell holds the code, or under Mono the chosen item's text, which begins with the code.
        Dissidio.Meses = dgvDissidio.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).
            Select(Function(r) New OpçõesDissidioMes With {.Mes = CInt(r.Cells(ColunaMes.Index).Value), .CodRubrica = CShort(Val(r.Cells(ColunaCodRubrica.Index).Value))}).ToList()
        Dim existeMeses As Boolean = Dissidio.Meses.Count > 0

        If existeAcordo Then
            ' Não pode ter acordo feito após a competência atual
            If AnoMes(dtpAcordoColetivo.Value) > MyApp.Competencia.AnoMes Then
                MsgBox("A data do acordo não pode ser maior do que a competência atual.", MsgBoxStyle.Exclamation)
                dtpAcordoColetivo.Focus()
                Exit Sub
            End If
        End If

        If existeAcordo And Not existeMeses Then
            ' Não pode ter a data do acordo e não ter nenhuma rubrica pra representar o dissídio
            MsgBox("É necessário informar as rubricas para o dissídio.", MsgBoxStyle.Exclamation)
            dgvDissidio.Focus()
            Exit Sub
        End If

        If Not existeAcordo And existeMeses Then
            ' Não pode ter rubricas e não ter a data da data do acordo
            MsgBox("É necessário informar a data do acordo coletivo.", MsgBoxStyle.Exclamation)
            dtpAcordoColetivo.Focus()
            Exit Sub
        End If

        ' Aqui já tem acordo e rubricas, mas pode nem existir dissídio (depende do flag TemDissidio)
        Dissidio.TemDissidio = existeAcordo And existeMeses
        Dissidio.DtAcordoColetivo = If(existeAcordo, dtpAcordoColetivo.Value, Date.MinValue)

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

#End Region

#Region "Métodos de seleção de opções"

    Private Sub optDtEfeitoManual_CheckedChanged(sender As Object, e As EventArgs) Handles optDtEfeitoManual.CheckedChanged
        dtpEfeito.Enabled = optDtEfeitoManual.Checked
    End Sub

    Private Sub dtpAcordoColetivo_ValueChanged(sender As Object, e As EventArgs) Handles dtpAcordoColetivo.ValueChanged
        ' Toggling the picker's checkbox also raises ValueChanged, which keeps the frame in step
        ' with it.
        fraDtEfeito.Enabled = dtpAcordoColetivo.Checked
    End Sub

#End Region

End Class
