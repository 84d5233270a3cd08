' A drop-down control for choosing which employees to process: all, initial registration, new
' admissions or one registration number. The committed choice lives in two fields. Opening the
' drop-down copies it into the radio buttons, OK validates the edits and writes them back, Cancel
' discards them, and SetText renders the choice as the control's text.
Imports System.Windows.Forms

<System.ComponentModel.ToolboxItem(True)> _
Friend Class SelecaoControl
    Inherits DropDownControl

    Public Enum SelecaoFunc
        Todos
        CadIni
        Novos
        ApenasUm
    End Enum

    Dim _selecao As SelecaoFunc
    Dim _matriculaSelecionada As Integer

    Public Sub New()
        InitializeComponent()
        InitializeDropDown(Of SelecaoDropDownForm)(Me.panPrincipal)
    End Sub

    Public ReadOnly Property Selecao() As SelecaoFunc
        Get
            Selecao = _selecao
        End Get
    End Property

    Public ReadOnly Property MatriculaSelecionada() As Integer
        Get
            MatriculaSelecionada = _matriculaSelecionada
        End Get
    End Property
    ''' <summary>
    ''' A registration of 42 displays as "Apenas um funcionário [000042]", padded to six digits.
    ''' </summary>
    Private Sub SetText()
        Select Case _selecao
            Case SelecaoFunc.Todos
                Text = "Todos"
            Case SelecaoFunc.CadIni
                Text = "Cadastramento inicial"
            Case SelecaoFunc.Novos
                Text = "Novas admissões"
            Case SelecaoFunc.ApenasUm
                Text = String.Format("Apenas um funcionário [{0:000000}]", _matriculaSelecionada)
        End Select
    End Sub
    Private Sub SelecaoControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetText()
    End Sub

    ''' <summary>
    ''' Only the ApenasUm case refills txtMatricula; otherwise the text box keeps whatever was typed
    ''' before.
    ''' </summary>
    Private Sub SelecaoControl_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DropDown
        Select Case _selecao
            Case SelecaoFunc.Todos
                optTodos.Checked = True
            Case SelecaoFunc.CadIni
                optCadini.Checked = True
            Case SelecaoFunc.Novos
                optNovos.Checked = True
            Case SelecaoFunc.ApenasUm
                optApenasUm.Checked = True
                txtMatricula.Text = _matriculaSelecionada.ToString()
        End Select
    End Sub

    Private Sub optApenasUm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optApenasUm.Click
        txtMatricula.Focus()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        If optTodos.Checked Then
            _selecao = SelecaoFunc.Todos
        ElseIf optCadini.Checked Then
            _selecao = SelecaoFunc.CadIni
        ElseIf optNovos.Checked Then
            _selecao = SelecaoFunc.Novos
        ElseIf optApenasUm.Checked Then
            ' Val reads the leading number, so an empty box or "abc" gives 0 and is rejected while
            ' the drop-down stays open; "12x" yields 12.
            If CInt(Val(txtMatricula.Text)) = 0 Then
                MsgBox("É necessário escolher uma matrícula.", vbExclamation)
                txtMatricula.Focus()
                Exit Sub
            End If
            _selecao = SelecaoFunc.ApenasUm
            _matriculaSelecionada = CInt(Val(txtMatricula.Text))
        Else
        End If

        ' Runs even when no option is checked, which leaves the state unchanged.
        SetText()
        CloseDropDown()

    End Sub

    ''' <summary>
    ''' Leaves both fields untouched, so the next DropDown restores the last committed choice.
    ''' </summary>
    Private Sub btnCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelar.Click

        CloseDropDown()

    End Sub

    ''' <summary>
    ''' Together with optApenasUm_Click, entering the text box always selects the single-employee
    ''' option.
    ''' </summary>
    Private Sub txtMatricula_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMatricula.GotFocus
        optApenasUm.Checked = True
    End Sub

End Class
Friend Class SelecaoDropDownForm
    Inherits DropDownForm
    ''' <summary>
    ''' Finds the buttons by name inside the added panel, so renaming btnOK or btnCancelar leaves
    ''' Enter or Esc unbound.
    ''' </summary>
    Private Sub SelecaoDropDownForm_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        AcceptButton = DirectCast(e.Control.Controls("btnOK"), Button)
        CancelButton = DirectCast(e.Control.Controls("btnCancelar"), Button)
    End Sub
End Class
