Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmComboVisao
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		Form_Initialize()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdAjuda As System.Windows.Forms.Button
	Public WithEvents _optEmpresa_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optEmpresa_0 As System.Windows.Forms.RadioButton
	Public WithEvents _fraVisao_4 As System.Windows.Forms.GroupBox
	Public WithEvents chkDepartamento As System.Windows.Forms.CheckBox
	Public WithEvents _optFuncionario_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optFuncionario_0 As System.Windows.Forms.RadioButton
	Public WithEvents _fraVisao_1 As System.Windows.Forms.GroupBox
	Public WithEvents _fraVisao_0 As System.Windows.Forms.GroupBox
	Public WithEvents _chkAtividade_2 As System.Windows.Forms.CheckBox
	Public WithEvents _optDesligados_3 As System.Windows.Forms.RadioButton
	Public WithEvents _optDesligados_2 As System.Windows.Forms.RadioButton
	Public WithEvents _optDesligados_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optDesligados_0 As System.Windows.Forms.RadioButton
	Public WithEvents _fraVisao_3 As System.Windows.Forms.GroupBox
	Public WithEvents _chkAtividade_3 As System.Windows.Forms.CheckBox
	Public WithEvents _chkAtividade_1 As System.Windows.Forms.CheckBox
	Public WithEvents _chkAtividade_0 As System.Windows.Forms.CheckBox
	Public WithEvents _fraVisao_2 As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancelar As System.Windows.Forms.Button
	Public WithEvents cmdAplicar As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdAjuda = New System.Windows.Forms.Button()
        Me._fraVisao_0 = New System.Windows.Forms.GroupBox()
        Me._fraVisao_4 = New System.Windows.Forms.GroupBox()
        Me._optEmpresa_1 = New System.Windows.Forms.RadioButton()
        Me._optEmpresa_0 = New System.Windows.Forms.RadioButton()
        Me.chkDepartamento = New System.Windows.Forms.CheckBox()
        Me._fraVisao_1 = New System.Windows.Forms.GroupBox()
        Me._optFuncionario_1 = New System.Windows.Forms.RadioButton()
        Me._optFuncionario_0 = New System.Windows.Forms.RadioButton()
        Me._fraVisao_2 = New System.Windows.Forms.GroupBox()
        Me._chkAtividade_2 = New System.Windows.Forms.CheckBox()
        Me._fraVisao_3 = New System.Windows.Forms.GroupBox()
        Me._optDesligados_3 = New System.Windows.Forms.RadioButton()
        Me._optDesligados_2 = New System.Windows.Forms.RadioButton()
        Me._optDesligados_1 = New System.Windows.Forms.RadioButton()
        Me._optDesligados_0 = New System.Windows.Forms.RadioButton()
        Me._chkAtividade_3 = New System.Windows.Forms.CheckBox()
        Me._chkAtividade_1 = New System.Windows.Forms.CheckBox()
        Me._chkAtividade_0 = New System.Windows.Forms.CheckBox()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        Me.cmdAplicar = New System.Windows.Forms.Button()
        Me._fraVisao_0.SuspendLayout()
        Me._fraVisao_4.SuspendLayout()
        Me._fraVisao_1.SuspendLayout()
        Me._fraVisao_2.SuspendLayout()
        Me._fraVisao_3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdAjuda
        '
        Me.cmdAjuda.AutoSize = True
        Me.cmdAjuda.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAjuda.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAjuda.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAjuda.Location = New System.Drawing.Point(134, 377)
        Me.cmdAjuda.Name = "cmdAjuda"
        Me.cmdAjuda.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAjuda.Size = New System.Drawing.Size(57, 23)
        Me.cmdAjuda.TabIndex = 20
        Me.cmdAjuda.Text = "Ajuda"
        Me.cmdAjuda.UseVisualStyleBackColor = False
        '
        '_fraVisao_0
        '
        Me._fraVisao_0.BackColor = System.Drawing.SystemColors.Control
        Me._fraVisao_0.Controls.Add(Me._fraVisao_4)
        Me._fraVisao_0.Controls.Add(Me.chkDepartamento)
        Me._fraVisao_0.Controls.Add(Me._fraVisao_1)
        Me._fraVisao_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraVisao_0.Location = New System.Drawing.Point(8, 8)
        Me._fraVisao_0.Name = "_fraVisao_0"
        Me._fraVisao_0.Padding = New System.Windows.Forms.Padding(0)
        Me._fraVisao_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraVisao_0.Size = New System.Drawing.Size(184, 183)
        Me._fraVisao_0.TabIndex = 0
        Me._fraVisao_0.TabStop = False
        Me._fraVisao_0.Text = "Organização:"
        '
        '_fraVisao_4
        '
        Me._fraVisao_4.BackColor = System.Drawing.SystemColors.Control
        Me._fraVisao_4.Controls.Add(Me._optEmpresa_1)
        Me._fraVisao_4.Controls.Add(Me._optEmpresa_0)
        Me._fraVisao_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraVisao_4.Location = New System.Drawing.Point(8, 20)
        Me._fraVisao_4.Name = "_fraVisao_4"
        Me._fraVisao_4.Padding = New System.Windows.Forms.Padding(0)
        Me._fraVisao_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraVisao_4.Size = New System.Drawing.Size(164, 57)
        Me._fraVisao_4.TabIndex = 1
        Me._fraVisao_4.TabStop = False
        Me._fraVisao_4.Text = "Empresas"
        '
        '_optEmpresa_1
        '
        Me._optEmpresa_1.BackColor = System.Drawing.SystemColors.Control
        Me._optEmpresa_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optEmpresa_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optEmpresa_1.Location = New System.Drawing.Point(8, 34)
        Me._optEmpresa_1.Name = "_optEmpresa_1"
        Me._optEmpresa_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optEmpresa_1.Size = New System.Drawing.Size(97, 17)
        Me._optEmpresa_1.TabIndex = 3
        Me._optEmpresa_1.TabStop = True
        Me._optEmpresa_1.Text = "Nome"
        Me._optEmpresa_1.UseVisualStyleBackColor = False
        '
        '_optEmpresa_0
        '
        Me._optEmpresa_0.BackColor = System.Drawing.SystemColors.Control
        Me._optEmpresa_0.Checked = True
        Me._optEmpresa_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optEmpresa_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optEmpresa_0.Location = New System.Drawing.Point(8, 18)
        Me._optEmpresa_0.Name = "_optEmpresa_0"
        Me._optEmpresa_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optEmpresa_0.Size = New System.Drawing.Size(97, 17)
        Me._optEmpresa_0.TabIndex = 2
        Me._optEmpresa_0.TabStop = True
        Me._optEmpresa_0.Text = "Código"
        Me._optEmpresa_0.UseVisualStyleBackColor = False
        '
        'chkDepartamento
        '
        Me.chkDepartamento.BackColor = System.Drawing.SystemColors.Control
        Me.chkDepartamento.CausesValidation = False
        Me.chkDepartamento.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkDepartamento.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkDepartamento.Location = New System.Drawing.Point(16, 88)
        Me.chkDepartamento.Name = "chkDepartamento"
        Me.chkDepartamento.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkDepartamento.Size = New System.Drawing.Size(97, 17)
        Me.chkDepartamento.TabIndex = 4
        Me.chkDepartamento.Text = "Departamento"
        Me.chkDepartamento.UseVisualStyleBackColor = False
        '
        '_fraVisao_1
        '
        Me._fraVisao_1.BackColor = System.Drawing.SystemColors.Control
        Me._fraVisao_1.Controls.Add(Me._optFuncionario_1)
        Me._fraVisao_1.Controls.Add(Me._optFuncionario_0)
        Me._fraVisao_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraVisao_1.Location = New System.Drawing.Point(8, 116)
        Me._fraVisao_1.Name = "_fraVisao_1"
        Me._fraVisao_1.Padding = New System.Windows.Forms.Padding(0)
        Me._fraVisao_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraVisao_1.Size = New System.Drawing.Size(164, 57)
        Me._fraVisao_1.TabIndex = 5
        Me._fraVisao_1.TabStop = False
        Me._fraVisao_1.Text = "Funcionários"
        '
        '_optFuncionario_1
        '
        Me._optFuncionario_1.BackColor = System.Drawing.SystemColors.Control
        Me._optFuncionario_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optFuncionario_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optFuncionario_1.Location = New System.Drawing.Point(8, 34)
        Me._optFuncionario_1.Name = "_optFuncionario_1"
        Me._optFuncionario_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optFuncionario_1.Size = New System.Drawing.Size(97, 17)
        Me._optFuncionario_1.TabIndex = 7
        Me._optFuncionario_1.TabStop = True
        Me._optFuncionario_1.Text = "Nome"
        Me._optFuncionario_1.UseVisualStyleBackColor = False
        '
        '_optFuncionario_0
        '
        Me._optFuncionario_0.BackColor = System.Drawing.SystemColors.Control
        Me._optFuncionario_0.Checked = True
        Me._optFuncionario_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optFuncionario_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optFuncionario_0.Location = New System.Drawing.Point(8, 18)
        Me._optFuncionario_0.Name = "_optFuncionario_0"
        Me._optFuncionario_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optFuncionario_0.Size = New System.Drawing.Size(97, 17)
        Me._optFuncionario_0.TabIndex = 6
        Me._optFuncionario_0.TabStop = True
        Me._optFuncionario_0.Text = "Matrícula"
        Me._optFuncionario_0.UseVisualStyleBackColor = False
        '
        '_fraVisao_2
        '
        Me._fraVisao_2.BackColor = System.Drawing.SystemColors.Control
        Me._fraVisao_2.Controls.Add(Me._chkAtividade_2)
        Me._fraVisao_2.Controls.Add(Me._fraVisao_3)
        Me._fraVisao_2.Controls.Add(Me._chkAtividade_3)
        Me._fraVisao_2.Controls.Add(Me._chkAtividade_1)
        Me._fraVisao_2.Controls.Add(Me._chkAtividade_0)
        Me._fraVisao_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraVisao_2.Location = New System.Drawing.Point(8, 200)
        Me._fraVisao_2.Name = "_fraVisao_2"
        Me._fraVisao_2.Padding = New System.Windows.Forms.Padding(0)
        Me._fraVisao_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraVisao_2.Size = New System.Drawing.Size(184, 167)
        Me._fraVisao_2.TabIndex = 8
        Me._fraVisao_2.TabStop = False
        Me._fraVisao_2.Text = "Mostrar:"
        '
        '_chkAtividade_2
        '
        Me._chkAtividade_2.BackColor = System.Drawing.SystemColors.Control
        Me._chkAtividade_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkAtividade_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkAtividade_2.Location = New System.Drawing.Point(16, 48)
        Me._chkAtividade_2.Name = "_chkAtividade_2"
        Me._chkAtividade_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkAtividade_2.Size = New System.Drawing.Size(76, 17)
        Me._chkAtividade_2.TabIndex = 11
        Me._chkAtividade_2.Text = "Desligados"
        Me._chkAtividade_2.UseVisualStyleBackColor = False
        '
        '_fraVisao_3
        '
        Me._fraVisao_3.BackColor = System.Drawing.SystemColors.Control
        Me._fraVisao_3.Controls.Add(Me._optDesligados_3)
        Me._fraVisao_3.Controls.Add(Me._optDesligados_2)
        Me._fraVisao_3.Controls.Add(Me._optDesligados_1)
        Me._fraVisao_3.Controls.Add(Me._optDesligados_0)
        Me._fraVisao_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._fraVisao_3.Location = New System.Drawing.Point(8, 50)
        Me._fraVisao_3.Name = "_fraVisao_3"
        Me._fraVisao_3.Padding = New System.Windows.Forms.Padding(0)
        Me._fraVisao_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._fraVisao_3.Size = New System.Drawing.Size(164, 90)
        Me._fraVisao_3.TabIndex = 12
        Me._fraVisao_3.TabStop = False
        '
        '_optDesligados_3
        '
        Me._optDesligados_3.BackColor = System.Drawing.SystemColors.Control
        Me._optDesligados_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._optDesligados_3.Enabled = False
        Me._optDesligados_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optDesligados_3.Location = New System.Drawing.Point(24, 66)
        Me._optDesligados_3.Name = "_optDesligados_3"
        Me._optDesligados_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optDesligados_3.Size = New System.Drawing.Size(97, 17)
        Me._optDesligados_3.TabIndex = 16
        Me._optDesligados_3.TabStop = True
        Me._optDesligados_3.Text = "No ano anterior"
        Me._optDesligados_3.UseVisualStyleBackColor = False
        '
        '_optDesligados_2
        '
        Me._optDesligados_2.BackColor = System.Drawing.SystemColors.Control
        Me._optDesligados_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optDesligados_2.Enabled = False
        Me._optDesligados_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optDesligados_2.Location = New System.Drawing.Point(24, 50)
        Me._optDesligados_2.Name = "_optDesligados_2"
        Me._optDesligados_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optDesligados_2.Size = New System.Drawing.Size(81, 17)
        Me._optDesligados_2.TabIndex = 15
        Me._optDesligados_2.TabStop = True
        Me._optDesligados_2.Text = "No ano"
        Me._optDesligados_2.UseVisualStyleBackColor = False
        '
        '_optDesligados_1
        '
        Me._optDesligados_1.BackColor = System.Drawing.SystemColors.Control
        Me._optDesligados_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optDesligados_1.Enabled = False
        Me._optDesligados_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optDesligados_1.Location = New System.Drawing.Point(24, 34)
        Me._optDesligados_1.Name = "_optDesligados_1"
        Me._optDesligados_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optDesligados_1.Size = New System.Drawing.Size(81, 17)
        Me._optDesligados_1.TabIndex = 14
        Me._optDesligados_1.TabStop = True
        Me._optDesligados_1.Text = "No mês"
        Me._optDesligados_1.UseVisualStyleBackColor = False
        '
        '_optDesligados_0
        '
        Me._optDesligados_0.BackColor = System.Drawing.SystemColors.Control
        Me._optDesligados_0.Checked = True
        Me._optDesligados_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optDesligados_0.Enabled = False
        Me._optDesligados_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optDesligados_0.Location = New System.Drawing.Point(24, 18)
        Me._optDesligados_0.Name = "_optDesligados_0"
        Me._optDesligados_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optDesligados_0.Size = New System.Drawing.Size(81, 17)
        Me._optDesligados_0.TabIndex = 13
        Me._optDesligados_0.TabStop = True
        Me._optDesligados_0.Text = "Todos"
        Me._optDesligados_0.UseVisualStyleBackColor = False
        '
        '_chkAtividade_3
        '
        Me._chkAtividade_3.BackColor = System.Drawing.SystemColors.Control
        Me._chkAtividade_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkAtividade_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkAtividade_3.Location = New System.Drawing.Point(16, 144)
        Me._chkAtividade_3.Name = "_chkAtividade_3"
        Me._chkAtividade_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkAtividade_3.Size = New System.Drawing.Size(129, 17)
        Me._chkAtividade_3.TabIndex = 17
        Me._chkAtividade_3.Text = "Seleção personalizada"
        Me._chkAtividade_3.UseVisualStyleBackColor = False
        '
        '_chkAtividade_1
        '
        Me._chkAtividade_1.BackColor = System.Drawing.SystemColors.Control
        Me._chkAtividade_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkAtividade_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkAtividade_1.Location = New System.Drawing.Point(16, 32)
        Me._chkAtividade_1.Name = "_chkAtividade_1"
        Me._chkAtividade_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkAtividade_1.Size = New System.Drawing.Size(76, 17)
        Me._chkAtividade_1.TabIndex = 10
        Me._chkAtividade_1.Text = "Afastados"
        Me._chkAtividade_1.UseVisualStyleBackColor = False
        '
        '_chkAtividade_0
        '
        Me._chkAtividade_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkAtividade_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkAtividade_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkAtividade_0.Location = New System.Drawing.Point(16, 16)
        Me._chkAtividade_0.Name = "_chkAtividade_0"
        Me._chkAtividade_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkAtividade_0.Size = New System.Drawing.Size(76, 17)
        Me._chkAtividade_0.TabIndex = 9
        Me._chkAtividade_0.Text = "Ativos"
        Me._chkAtividade_0.UseVisualStyleBackColor = False
        '
        'cmdCancelar
        '
        Me.cmdCancelar.AutoSize = True
        Me.cmdCancelar.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancelar.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancelar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancelar.Location = New System.Drawing.Point(71, 377)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancelar.Size = New System.Drawing.Size(59, 23)
        Me.cmdCancelar.TabIndex = 19
        Me.cmdCancelar.Text = "&Cancelar"
        Me.cmdCancelar.UseVisualStyleBackColor = False
        '
        'cmdAplicar
        '
        Me.cmdAplicar.AutoSize = True
        Me.cmdAplicar.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAplicar.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAplicar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAplicar.Location = New System.Drawing.Point(9, 377)
        Me.cmdAplicar.Name = "cmdAplicar"
        Me.cmdAplicar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAplicar.Size = New System.Drawing.Size(57, 23)
        Me.cmdAplicar.TabIndex = 18
        Me.cmdAplicar.Text = "&Aplicar"
        Me.cmdAplicar.UseVisualStyleBackColor = False
        '
        'frmComboVisao
        '
        Me.AcceptButton = Me.cmdAplicar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancelar
        Me.ClientSize = New System.Drawing.Size(202, 404)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdAjuda)
        Me.Controls.Add(Me._fraVisao_0)
        Me.Controls.Add(Me._fraVisao_2)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.cmdAplicar)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(1, 1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmComboVisao"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me._fraVisao_0.ResumeLayout(False)
        Me._fraVisao_4.ResumeLayout(False)
        Me._fraVisao_1.ResumeLayout(False)
        Me._fraVisao_2.ResumeLayout(False)
        Me._fraVisao_3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
