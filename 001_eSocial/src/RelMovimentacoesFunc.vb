''' <summary>
''' Report of the employees of the selected companies admitted or dismissed (Atividade 3) in the
''' current competence.
''' </summary>
Friend Class RelMovimentacoesFunc

    ''' <summary>
    ''' Disposing on close means each opening needs a new instance of this form.
    ''' </summary>
    Private Sub RelMovimentacoesFunc_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Dispose()
    End Sub

    Private Sub RelMovimentacoesFunc_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' This text is display only: the query below reads MyApp.Competencia.AnoMes, so editing it
        ' never changes which employees are selected.
        txtCompetencia.Text = MyApp.Competencia.Data.ToString("MM/yyyy")
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        MyApp.SetWaitCursor()

        Dim rpt As New CrystalHelper
        rpt.OpenReport(MyApp.CombinarPastaModelos("eSocial_MovimentacoesFunc.rpt"))
        rpt.ChangeTablesLocation(MyApp.db.DatabasePathAndName, False)

        ' One ? per selected company, then the competence (yyyyMM) for admission and dismissal.
        Dim empresas As List(Of Short) = MyApp.EmpregadorSelecionado.ListaEmpresasSelecionadas
        Dim anoMes As String = CStr(MyApp.Competencia.AnoMes)
        ' The values are positional and must follow the order of the ? marks: every selected
        ' company in list order, then the competence for admission, then the competence for
        ' dismissal.
        Dim valores As New List(Of Object)(empresas.Cast(Of Object))
        valores.Add(anoMes)
        valores.Add(anoMes)
        ' An employee admitted and dismissed in the same competence passes both tests but is still
        ' a single row, so it is listed once.
        Dim funcionarios As DataTable = RelatoriosHelper.Consultar(
            "SELECT Empresa, Matricula, Nome, Admissao, DataRescisao FROM Funcionarios" &
            $" WHERE Empresa IN ({String.Join(",", empresas.Select(Function(x) "?"))})" &
            " AND (Format(Admissao, 'yyyyMM') = ? OR (Atividade = 3 AND Format(DataRescisao, 'yyyyMM') = ?))" &
            " ORDER BY Empresa, Matricula", valores.ToArray())

        ' An empty result shows a message instead of an empty preview.
        If funcionarios.Rows.Count > 0 Then
            rpt.SetTableDataSource("eSocial_MovimentacoesFunc_ttx", funcionarios)
            rpt.PreviewReport("Movimentações de entrada e saída de funcionários", MyApp.MainForm)
        Else
            RelatoriosHelper.MsgImpressaoVazia()
        End If

        MyApp.ReleaseWaitCursor(False)
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Close()
    End Sub

End Class
