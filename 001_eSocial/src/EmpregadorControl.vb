''' <summary>
''' Provides a drop-down selector for one employer and some or all of its companies, shown as a tree
''' whose root nodes are employers and whose child nodes are companies. Check events keep a pending
''' selection in step with the tree, and OK copies it to MyApp.EmpregadorSelecionado and raises
''' EmpregadorChanged only when it differs from the value there before. Cancel unchecks the pending
''' employer instead. BeforeCheck lets only one employer be checked at a time and keeps at least one
''' of its companies checked. DbChanged must be called when a database opens or closes, so that the
''' tree is rebuilt or cleared and the state is reset.
''' </summary>
<System.ComponentModel.ToolboxItem(True)>
Friend Class EmpregadorControl
    Inherits DropDownControl

    ''' <summary>
    ''' Root nodes checked so far. BeforeCheck unchecks its first entry when the user checks a node
    ''' under a different employer that is not checked.
    ''' </summary>
    Private mCheckedEmpregadores As New List(Of TreeNode)
    ''' <summary>
    ''' Pending selection built by AfterCheck; btnOK_Click is the only place that copies it to
    ''' MyApp.EmpregadorSelecionado.
    ''' </summary>
    Private mEmpregadorSelecionado As EmpregadorEmpresas
    ''' <summary>
    ''' Employer node committed by the last OK. DropDown checks it again, so reopening starts from
    ''' the committed choice.
    ''' </summary>
    Private mEmpregadorSelecionadoNode As TreeNode

    Public Event EmpregadorChanged()

    Public Sub New()
        InitializeComponent()

        InitializeDropDown(Of EmpregadorDropDownForm)(panPrincipal)
    End Sub

    Public Sub DbChanged(dbIsBeingOpened As Boolean)
        mCheckedEmpregadores.Clear()
        mEmpregadorSelecionado = Nothing
        mEmpregadorSelecionadoNode = Nothing
        If dbIsBeingOpened Then
            Call EmpregadorHelper.MontarListaEmpregadores(trvEmpregadores)
            If trvEmpregadores.Nodes.Count > 0 Then trvEmpregadores.SelectedNode = trvEmpregadores.Nodes(0)
        Else
            trvEmpregadores.Nodes.Clear()
        End If
        SetText()
    End Sub

    Private Sub SetText()
        If mEmpregadorSelecionado Is Nothing Then
            Text = "(nenhum)"
        Else
            ' Equal counts mean every company is checked; for example, 3 of 5 checked shows the
            ' name followed by " (parcial)".
            If mEmpregadorSelecionado.ListaEmpresasEmpregador.Count = mEmpregadorSelecionado.ListaEmpresasSelecionadas.Count Then
                Text = mEmpregadorSelecionado.ToString
            Else
                Text = mEmpregadorSelecionado.ToString & " (parcial)"
            End If
        End If
    End Sub

    Private Function EmpregadorFoiAlterado() As Boolean
        ' Both Nothing counts as unchanged; only one of them Nothing counts as changed.
        If mEmpregadorSelecionado Is Nothing Then
            If MyApp.EmpregadorSelecionado Is Nothing Then
                Return False
            Else
                Return True
            End If
        End If

        Return Not mEmpregadorSelecionado.Equals(MyApp.EmpregadorSelecionado)
    End Function

    Private Sub EmpregadorControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        SetText()
    End Sub

    Private Sub EmpregadorControl_DropDown(sender As Object, e As EventArgs) Handles Me.DropDown
        ' The pending selection is rebuilt below by checking the committed node again, which runs
        ' AfterCheck.
        mCheckedEmpregadores.Clear()
        mEmpregadorSelecionado = Nothing
        If mEmpregadorSelecionadoNode Is Nothing Then
            If trvEmpregadores.Nodes.Count > 0 Then trvEmpregadores.SelectedNode = trvEmpregadores.Nodes(0)
        Else
            trvEmpregadores.SelectedNode = mEmpregadorSelecionadoNode
            ' A check set from code has Action Unknown, so AfterCheck does not cascade it to the
            ' companies and BeforeCheck skips validation. This keeps a partial company selection
            ' as it was.
            trvEmpregadores.SelectedNode.Checked = True
            ' Mono raises no AfterCheck for a node already checked: it is raised here, as Windows does.
            If mEmpregadorSelecionado Is Nothing Then trvEmpregadores_AfterCheck(trvEmpregadores, New TreeViewEventArgs(trvEmpregadores.SelectedNode))
        End If
    End Sub

    Private Sub EmpregadorControl_DropDownClosed(sender As Object, e As EventArgs) Handles Me.DropDownClosed
        txtPesquisa.Text = String.Empty
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' No employer at all (Nothing) can be committed, but an employer with zero companies
        ' cannot.
        If mEmpregadorSelecionado IsNot Nothing AndAlso
        mEmpregadorSelecionado.ListaEmpresasSelecionadas.Count = 0 Then
            MessageBox.Show("É necessário escolher pelo menos uma empresa.")
            Exit Sub
        End If

        ' Compared before the assignment below; after it, the two values would always be equal.
        Dim foiAlterado As Boolean = EmpregadorFoiAlterado()
        MyApp.EmpregadorSelecionado = mEmpregadorSelecionado
        SetText()
        ' The employer of the last node changed (a company's parent) is remembered.
        Dim empregadorNode As TreeNode = If(trvEmpregadores.SelectedNode?.Parent, trvEmpregadores.SelectedNode)
        If empregadorNode IsNot Nothing AndAlso empregadorNode.Checked Then
            mEmpregadorSelecionadoNode = empregadorNode
        Else
            mEmpregadorSelecionadoNode = Nothing
        End If
        CloseDropDown()
        If foiAlterado Then RaiseEvent EmpregadorChanged()
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        If mEmpregadorSelecionado IsNot Nothing AndAlso EmpregadorFoiAlterado() Then
            ' The companies are unchecked first, so AfterCheck removes each code; the employer is
            ' unchecked last, which clears the list and the pending selection.
            Dim empregadorNode As TreeNode = If(trvEmpregadores.SelectedNode.Parent, trvEmpregadores.SelectedNode)
            For Each chk As TreeNode In empregadorNode.Nodes
                chk.Checked = False
            Next
            empregadorNode.Checked = False
        End If
        CloseDropDown()
    End Sub

    Private Sub trvEmpregadores_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles trvEmpregadores.AfterCheck
        ' Employer nodes and company nodes both carry an EmpregadorEmpresas in Tag; on a company
        ' node it supplies CodEmpresa.
        If e.Node.Parent Is Nothing Then
            If e.Node.Checked Then
                mCheckedEmpregadores.Add(e.Node)
                mEmpregadorSelecionado = TryCast(e.Node.Tag, EmpregadorEmpresas)
            Else
                mCheckedEmpregadores.Remove(e.Node)
                If mEmpregadorSelecionado IsNot Nothing Then mEmpregadorSelecionado.ListaEmpresasSelecionadas.Clear()
                mEmpregadorSelecionado = Nothing
            End If

            ' Only a user action cascades to the companies; checks set from code leave each
            ' company as it is.
            If e.Action <> TreeViewAction.Unknown Then
                For Each chk As TreeNode In e.Node.Nodes
                    chk.Checked = e.Node.Checked
                Next
            End If

            If e.Node.Checked Then
                e.Node.Expand()
            Else
                e.Node.Collapse()
            End If
        Else
            ' Checking a company checks its employer first, which runs this handler for the parent
            ' before the company code is added.
            If e.Node.Checked And Not e.Node.Parent.Checked Then
                e.Node.Parent.Checked = True
            End If

            Dim ee As EmpregadorEmpresas = TryCast(e.Node.Parent.Tag, EmpregadorEmpresas)
            Dim es As EmpregadorEmpresas = TryCast(e.Node.Tag, EmpregadorEmpresas)
            If e.Node.Checked Then
                ee.ListaEmpresasSelecionadas.Add(es.CodEmpresa)
            Else
                ee.ListaEmpresasSelecionadas.Remove(es.CodEmpresa)
            End If
        End If

        trvEmpregadores.SelectedNode = e.Node
    End Sub

    Private Sub trvEmpregadores_BeforeCheck(sender As Object, e As TreeViewCancelEventArgs) Handles trvEmpregadores.BeforeCheck
        ' Checks set from code, including the ones this control makes itself, are not validated.
        If e.Action = TreeViewAction.Unknown Then Exit Sub

        Dim empregadorNode As Boolean = e.Node.Parent Is Nothing
        Dim empregador As TreeNode = If(e.Node.Parent, e.Node)
        ' Checking an employer, or a company under a different employer, unchecks the employer
        ' checked before, so the selection moves to the new employer.
        If mCheckedEmpregadores.Count > 0 And Not empregador.Checked Then
            mCheckedEmpregadores.Item(0).Checked = False
        End If

        ' e.Node.Checked still holds the state before the change, so this is a company being
        ' unchecked; it is refused when it is the last one in the list.
        If Not empregadorNode And e.Node.Checked Then
            Dim et As EmpregadorEmpresas = TryCast(empregador.Tag, EmpregadorEmpresas)
            If et.ListaEmpresasSelecionadas.Count = 1 Then
                MessageBox.Show("É necessário ter pelo menos uma empresa selecionada no empregador.")
                e.Cancel = True
            Else
            End If
        Else
        End If
    End Sub

    Private Sub txtPesquisa_Enter(sender As Object, e As EventArgs) Handles txtPesquisa.Enter
        ' While the search box has focus, Enter must not trigger OK; KeyDown sends it to the
        ' search button instead.
        _dropDownForm.AcceptButton = Nothing
    End Sub

    Private Sub txtPesquisa_Leave(sender As Object, e As EventArgs) Handles txtPesquisa.Leave
        _dropDownForm.AcceptButton = btnOK
    End Sub

    Private Sub txtPesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPesquisa.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            btnPesquisar.Focus()
            btnPesquisar.PerformClick()
        End If
    End Sub

    Private Sub txtPesquisa_TextChanged(sender As Object, e As EventArgs) Handles txtPesquisa.TextChanged
        trvEmpregadores.Search(txtPesquisa.Text)
    End Sub

    Private Sub btnPesquisar_Click(sender As Object, e As EventArgs) Handles btnPesquisar.Click
        ' With no nodes or no search text there is nothing to search.
        If trvEmpregadores.Nodes.Count = 0 Then Exit Sub
        If String.IsNullOrEmpty(txtPesquisa.Text) Then Exit Sub

        trvEmpregadores.SearchNext()
    End Sub
End Class
