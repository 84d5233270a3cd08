<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmComboSelecao
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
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
	Public WithEvents _optSelecao_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optSelecao_3 As System.Windows.Forms.RadioButton
	Public WithEvents cmdCancelar As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents _optSelecao_0 As System.Windows.Forms.RadioButton
	Public WithEvents _optSelecao_2 As System.Windows.Forms.RadioButton
	Public WithEvents _chkSalario_6 As System.Windows.Forms.CheckBox
	Public WithEvents _chkSalario_5 As System.Windows.Forms.CheckBox
	Public WithEvents _chkSalario_4 As System.Windows.Forms.CheckBox
	Public WithEvents _chkSalario_3 As System.Windows.Forms.CheckBox
	Public WithEvents _chkSalario_2 As System.Windows.Forms.CheckBox
	Public WithEvents _chkSalario_1 As System.Windows.Forms.CheckBox
	Public WithEvents _chkSalario_0 As System.Windows.Forms.CheckBox
	Public WithEvents fraSalarios As System.Windows.Forms.GroupBox
	Public WithEvents _optIntervalo_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optIntervalo_0 As System.Windows.Forms.RadioButton
	Public WithEvents _txtLista_4 As System.Windows.Forms.TextBox
	Public WithEvents _txtLista_3 As System.Windows.Forms.TextBox
	Public WithEvents _txtLista_2 As System.Windows.Forms.TextBox
	Public WithEvents _txtLista_1 As System.Windows.Forms.TextBox
	Public WithEvents _txtLista_5 As System.Windows.Forms.TextBox
	Public WithEvents _txtLista_0 As System.Windows.Forms.TextBox
	Public WithEvents _lblSelecao_13 As System.Windows.Forms.Label
	Public WithEvents _lblSelecao_12 As System.Windows.Forms.Label
	Public WithEvents _lblSelecao_11 As System.Windows.Forms.Label
	Public WithEvents _lblSelecao_10 As System.Windows.Forms.Label
	Public WithEvents _lblSelecao_14 As System.Windows.Forms.Label
	Public WithEvents _lblSelecao_9 As System.Windows.Forms.Label
	Public WithEvents _fraIntervalo_1 As System.Windows.Forms.GroupBox
	Public WithEvents _txtIntervalo_8 As System.Windows.Forms.TextBox
	Public WithEvents _txtIntervalo_9 As System.Windows.Forms.TextBox
	Public WithEvents _txtIntervalo_7 As System.Windows.Forms.TextBox
	Public WithEvents _txtIntervalo_6 As System.Windows.Forms.TextBox
	Public WithEvents _txtIntervalo_4 As System.Windows.Forms.TextBox
	Public WithEvents _txtIntervalo_5 As System.Windows.Forms.TextBox
	Public WithEvents _optCampo_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optCampo_0 As System.Windows.Forms.RadioButton
	Public WithEvents _txtIntervalo_13 As System.Windows.Forms.TextBox
	Public WithEvents _txtIntervalo_12 As System.Windows.Forms.TextBox
	Public WithEvents _txtIntervalo_11 As System.Windows.Forms.TextBox
	Public WithEvents _txtIntervalo_10 As System.Windows.Forms.TextBox
	Public WithEvents _txtIntervalo_3 As System.Windows.Forms.TextBox
	Public WithEvents _txtIntervalo_2 As System.Windows.Forms.TextBox
	Public WithEvents _txtIntervalo_1 As System.Windows.Forms.TextBox
	Public WithEvents _txtIntervalo_0 As System.Windows.Forms.TextBox
	Public WithEvents _lblSelecao_6 As System.Windows.Forms.Label
	Public WithEvents _lblSelecao_5 As System.Windows.Forms.Label
	Public WithEvents _lblSelecao_4 As System.Windows.Forms.Label
	Public WithEvents _lblSelecao_8 As System.Windows.Forms.Label
	Public WithEvents _lblSelecao_7 As System.Windows.Forms.Label
	Public WithEvents _lblSelecao_0 As System.Windows.Forms.Label
	Public WithEvents _lblSelecao_3 As System.Windows.Forms.Label
	Public WithEvents _lblSelecao_1 As System.Windows.Forms.Label
	Public WithEvents _lblSelecao_2 As System.Windows.Forms.Label
	Public WithEvents _fraIntervalo_0 As System.Windows.Forms.GroupBox
	Public WithEvents fraCustom As System.Windows.Forms.GroupBox
	Public WithEvents cmdPadrao As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdAjuda = New System.Windows.Forms.Button
		Me._optSelecao_1 = New System.Windows.Forms.RadioButton
		Me._optSelecao_3 = New System.Windows.Forms.RadioButton
		Me.cmdCancelar = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me._optSelecao_0 = New System.Windows.Forms.RadioButton
		Me._optSelecao_2 = New System.Windows.Forms.RadioButton
		Me.fraCustom = New System.Windows.Forms.GroupBox
		Me.fraSalarios = New System.Windows.Forms.GroupBox
		Me._chkSalario_6 = New System.Windows.Forms.CheckBox
		Me._chkSalario_5 = New System.Windows.Forms.CheckBox
		Me._chkSalario_4 = New System.Windows.Forms.CheckBox
		Me._chkSalario_3 = New System.Windows.Forms.CheckBox
		Me._chkSalario_2 = New System.Windows.Forms.CheckBox
		Me._chkSalario_1 = New System.Windows.Forms.CheckBox
		Me._chkSalario_0 = New System.Windows.Forms.CheckBox
		Me._optIntervalo_1 = New System.Windows.Forms.RadioButton
		Me._optIntervalo_0 = New System.Windows.Forms.RadioButton
		Me._fraIntervalo_1 = New System.Windows.Forms.GroupBox
		Me._txtLista_4 = New System.Windows.Forms.TextBox
		Me._txtLista_3 = New System.Windows.Forms.TextBox
		Me._txtLista_2 = New System.Windows.Forms.TextBox
		Me._txtLista_1 = New System.Windows.Forms.TextBox
		Me._txtLista_5 = New System.Windows.Forms.TextBox
		Me._txtLista_0 = New System.Windows.Forms.TextBox
		Me._lblSelecao_13 = New System.Windows.Forms.Label
		Me._lblSelecao_12 = New System.Windows.Forms.Label
		Me._lblSelecao_11 = New System.Windows.Forms.Label
		Me._lblSelecao_10 = New System.Windows.Forms.Label
		Me._lblSelecao_14 = New System.Windows.Forms.Label
		Me._lblSelecao_9 = New System.Windows.Forms.Label
		Me._fraIntervalo_0 = New System.Windows.Forms.GroupBox
		Me._txtIntervalo_8 = New System.Windows.Forms.TextBox
		Me._txtIntervalo_9 = New System.Windows.Forms.TextBox
		Me._txtIntervalo_7 = New System.Windows.Forms.TextBox
		Me._txtIntervalo_6 = New System.Windows.Forms.TextBox
		Me._txtIntervalo_4 = New System.Windows.Forms.TextBox
		Me._txtIntervalo_5 = New System.Windows.Forms.TextBox
		Me._optCampo_1 = New System.Windows.Forms.RadioButton
		Me._optCampo_0 = New System.Windows.Forms.RadioButton
		Me._txtIntervalo_13 = New System.Windows.Forms.TextBox
		Me._txtIntervalo_12 = New System.Windows.Forms.TextBox
		Me._txtIntervalo_11 = New System.Windows.Forms.TextBox
		Me._txtIntervalo_10 = New System.Windows.Forms.TextBox
		Me._txtIntervalo_3 = New System.Windows.Forms.TextBox
		Me._txtIntervalo_2 = New System.Windows.Forms.TextBox
		Me._txtIntervalo_1 = New System.Windows.Forms.TextBox
		Me._txtIntervalo_0 = New System.Windows.Forms.TextBox
		Me._lblSelecao_6 = New System.Windows.Forms.Label
		Me._lblSelecao_5 = New System.Windows.Forms.Label
		Me._lblSelecao_4 = New System.Windows.Forms.Label
		Me._lblSelecao_8 = New System.Windows.Forms.Label
		Me._lblSelecao_7 = New System.Windows.Forms.Label
		Me._lblSelecao_0 = New System.Windows.Forms.Label
		Me._lblSelecao_3 = New System.Windows.Forms.Label
		Me._lblSelecao_1 = New System.Windows.Forms.Label
		Me._lblSelecao_2 = New System.Windows.Forms.Label
		Me.cmdPadrao = New System.Windows.Forms.Button
		Me.fraCustom.SuspendLayout()
		Me.fraSalarios.SuspendLayout()
		Me._fraIntervalo_1.SuspendLayout()
		Me._fraIntervalo_0.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdAjuda
		'
		Me.cmdAjuda.AutoSize = True
		Me.cmdAjuda.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAjuda.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAjuda.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAjuda.Location = New System.Drawing.Point(344, 606)
		Me.cmdAjuda.Name = "cmdAjuda"
		Me.cmdAjuda.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAjuda.Size = New System.Drawing.Size(65, 23)
		Me.cmdAjuda.TabIndex = 57
		Me.cmdAjuda.Text = "Ajuda"
		Me.cmdAjuda.UseVisualStyleBackColor = False
		'
		'_optSelecao_1
		'
		Me._optSelecao_1.AutoSize = True
		Me._optSelecao_1.BackColor = System.Drawing.SystemColors.Control
		Me._optSelecao_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._optSelecao_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optSelecao_1.Location = New System.Drawing.Point(32, 48)
		Me._optSelecao_1.Name = "_optSelecao_1"
		Me._optSelecao_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optSelecao_1.Size = New System.Drawing.Size(108, 17)
		Me._optSelecao_1.TabIndex = 1
		Me._optSelecao_1.TabStop = True
		Me._optSelecao_1.Text = "Empresa corrente"
		Me._optSelecao_1.UseVisualStyleBackColor = False
		'
		'_optSelecao_3
		'
		Me._optSelecao_3.AutoSize = True
		Me._optSelecao_3.BackColor = System.Drawing.SystemColors.Control
		Me._optSelecao_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._optSelecao_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optSelecao_3.Location = New System.Drawing.Point(32, 112)
		Me._optSelecao_3.Name = "_optSelecao_3"
		Me._optSelecao_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optSelecao_3.Size = New System.Drawing.Size(132, 17)
		Me._optSelecao_3.TabIndex = 3
		Me._optSelecao_3.TabStop = True
		Me._optSelecao_3.Text = "Seleção personalizada"
		Me._optSelecao_3.UseVisualStyleBackColor = False
		'
		'cmdCancelar
		'
		Me.cmdCancelar.AutoSize = True
		Me.cmdCancelar.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancelar.CausesValidation = False
		Me.cmdCancelar.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancelar.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancelar.Location = New System.Drawing.Point(272, 606)
		Me.cmdCancelar.Name = "cmdCancelar"
		Me.cmdCancelar.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancelar.Size = New System.Drawing.Size(65, 23)
		Me.cmdCancelar.TabIndex = 56
		Me.cmdCancelar.Text = "&Cancelar"
		Me.cmdCancelar.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.AutoSize = True
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Location = New System.Drawing.Point(200, 606)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(65, 23)
		Me.cmdOK.TabIndex = 55
		Me.cmdOK.Text = "&OK"
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'_optSelecao_0
		'
		Me._optSelecao_0.AutoSize = True
		Me._optSelecao_0.BackColor = System.Drawing.SystemColors.Control
		Me._optSelecao_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optSelecao_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optSelecao_0.Location = New System.Drawing.Point(32, 16)
		Me._optSelecao_0.Name = "_optSelecao_0"
		Me._optSelecao_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optSelecao_0.Size = New System.Drawing.Size(55, 17)
		Me._optSelecao_0.TabIndex = 0
		Me._optSelecao_0.TabStop = True
		Me._optSelecao_0.Text = "Todos"
		Me._optSelecao_0.UseVisualStyleBackColor = False
		'
		'_optSelecao_2
		'
		Me._optSelecao_2.AutoSize = True
		Me._optSelecao_2.BackColor = System.Drawing.SystemColors.Control
		Me._optSelecao_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._optSelecao_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optSelecao_2.Location = New System.Drawing.Point(32, 80)
		Me._optSelecao_2.Name = "_optSelecao_2"
		Me._optSelecao_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optSelecao_2.Size = New System.Drawing.Size(122, 17)
		Me._optSelecao_2.TabIndex = 2
		Me._optSelecao_2.TabStop = True
		Me._optSelecao_2.Text = "Funcionário corrente"
		Me._optSelecao_2.UseVisualStyleBackColor = False
		'
		'fraCustom
		'
		Me.fraCustom.BackColor = System.Drawing.SystemColors.Control
		Me.fraCustom.Controls.Add(Me.fraSalarios)
		Me.fraCustom.Controls.Add(Me._optIntervalo_1)
		Me.fraCustom.Controls.Add(Me._optIntervalo_0)
		Me.fraCustom.Controls.Add(Me._fraIntervalo_1)
		Me.fraCustom.Controls.Add(Me._fraIntervalo_0)
		Me.fraCustom.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraCustom.Location = New System.Drawing.Point(16, 112)
		Me.fraCustom.Name = "fraCustom"
		Me.fraCustom.Padding = New System.Windows.Forms.Padding(0)
		Me.fraCustom.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraCustom.Size = New System.Drawing.Size(393, 485)
		Me.fraCustom.TabIndex = 4
		Me.fraCustom.TabStop = False
		Me.fraCustom.Visible = False
		'
		'fraSalarios
		'
		Me.fraSalarios.BackColor = System.Drawing.SystemColors.Control
		Me.fraSalarios.Controls.Add(Me._chkSalario_6)
		Me.fraSalarios.Controls.Add(Me._chkSalario_5)
		Me.fraSalarios.Controls.Add(Me._chkSalario_4)
		Me.fraSalarios.Controls.Add(Me._chkSalario_3)
		Me.fraSalarios.Controls.Add(Me._chkSalario_2)
		Me.fraSalarios.Controls.Add(Me._chkSalario_1)
		Me.fraSalarios.Controls.Add(Me._chkSalario_0)
		Me.fraSalarios.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraSalarios.Location = New System.Drawing.Point(16, 24)
		Me.fraSalarios.Name = "fraSalarios"
		Me.fraSalarios.Padding = New System.Windows.Forms.Padding(0)
		Me.fraSalarios.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraSalarios.Size = New System.Drawing.Size(361, 73)
		Me.fraSalarios.TabIndex = 5
		Me.fraSalarios.TabStop = False
		Me.fraSalarios.Text = "Tipos de salários"
		'
		'_chkSalario_6
		'
		Me._chkSalario_6.BackColor = System.Drawing.SystemColors.Control
		Me._chkSalario_6.Checked = True
		Me._chkSalario_6.CheckState = System.Windows.Forms.CheckState.Checked
		Me._chkSalario_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkSalario_6.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkSalario_6.Location = New System.Drawing.Point(288, 18)
		Me._chkSalario_6.Name = "_chkSalario_6"
		Me._chkSalario_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkSalario_6.Size = New System.Drawing.Size(57, 16)
		Me._chkSalario_6.TabIndex = 12
		Me._chkSalario_6.Text = "Outros"
		Me._chkSalario_6.UseVisualStyleBackColor = False
		'
		'_chkSalario_5
		'
		Me._chkSalario_5.BackColor = System.Drawing.SystemColors.Control
		Me._chkSalario_5.Checked = True
		Me._chkSalario_5.CheckState = System.Windows.Forms.CheckState.Checked
		Me._chkSalario_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkSalario_5.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkSalario_5.Location = New System.Drawing.Point(168, 50)
		Me._chkSalario_5.Name = "_chkSalario_5"
		Me._chkSalario_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkSalario_5.Size = New System.Drawing.Size(129, 16)
		Me._chkSalario_5.TabIndex = 11
		Me._chkSalario_5.Text = "Remuneração variável"
		Me._chkSalario_5.UseVisualStyleBackColor = False
		'
		'_chkSalario_4
		'
		Me._chkSalario_4.BackColor = System.Drawing.SystemColors.Control
		Me._chkSalario_4.Checked = True
		Me._chkSalario_4.CheckState = System.Windows.Forms.CheckState.Checked
		Me._chkSalario_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkSalario_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkSalario_4.Location = New System.Drawing.Point(168, 34)
		Me._chkSalario_4.Name = "_chkSalario_4"
		Me._chkSalario_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkSalario_4.Size = New System.Drawing.Size(97, 16)
		Me._chkSalario_4.TabIndex = 10
		Me._chkSalario_4.Text = "Autônomo"
		Me._chkSalario_4.UseVisualStyleBackColor = False
		'
		'_chkSalario_3
		'
		Me._chkSalario_3.BackColor = System.Drawing.SystemColors.Control
		Me._chkSalario_3.Checked = True
		Me._chkSalario_3.CheckState = System.Windows.Forms.CheckState.Checked
		Me._chkSalario_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkSalario_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkSalario_3.Location = New System.Drawing.Point(168, 18)
		Me._chkSalario_3.Name = "_chkSalario_3"
		Me._chkSalario_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkSalario_3.Size = New System.Drawing.Size(97, 16)
		Me._chkSalario_3.TabIndex = 9
		Me._chkSalario_3.Text = "Pró-Labore"
		Me._chkSalario_3.UseVisualStyleBackColor = False
		'
		'_chkSalario_2
		'
		Me._chkSalario_2.BackColor = System.Drawing.SystemColors.Control
		Me._chkSalario_2.Checked = True
		Me._chkSalario_2.CheckState = System.Windows.Forms.CheckState.Checked
		Me._chkSalario_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkSalario_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkSalario_2.Location = New System.Drawing.Point(16, 50)
		Me._chkSalario_2.Name = "_chkSalario_2"
		Me._chkSalario_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkSalario_2.Size = New System.Drawing.Size(145, 16)
		Me._chkSalario_2.TabIndex = 8
		Me._chkSalario_2.Text = "Horista c/Média de Horas"
		Me._chkSalario_2.UseVisualStyleBackColor = False
		'
		'_chkSalario_1
		'
		Me._chkSalario_1.BackColor = System.Drawing.SystemColors.Control
		Me._chkSalario_1.Checked = True
		Me._chkSalario_1.CheckState = System.Windows.Forms.CheckState.Checked
		Me._chkSalario_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkSalario_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkSalario_1.Location = New System.Drawing.Point(16, 34)
		Me._chkSalario_1.Name = "_chkSalario_1"
		Me._chkSalario_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkSalario_1.Size = New System.Drawing.Size(97, 16)
		Me._chkSalario_1.TabIndex = 7
		Me._chkSalario_1.Text = "Horista"
		Me._chkSalario_1.UseVisualStyleBackColor = False
		'
		'_chkSalario_0
		'
		Me._chkSalario_0.BackColor = System.Drawing.SystemColors.Control
		Me._chkSalario_0.Checked = True
		Me._chkSalario_0.CheckState = System.Windows.Forms.CheckState.Checked
		Me._chkSalario_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._chkSalario_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._chkSalario_0.Location = New System.Drawing.Point(16, 18)
		Me._chkSalario_0.Name = "_chkSalario_0"
		Me._chkSalario_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._chkSalario_0.Size = New System.Drawing.Size(97, 16)
		Me._chkSalario_0.TabIndex = 6
		Me._chkSalario_0.Text = "Mensalista"
		Me._chkSalario_0.UseVisualStyleBackColor = False
		'
		'_optIntervalo_1
		'
		Me._optIntervalo_1.AutoSize = True
		Me._optIntervalo_1.BackColor = System.Drawing.SystemColors.Control
		Me._optIntervalo_1.Checked = True
		Me._optIntervalo_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._optIntervalo_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optIntervalo_1.Location = New System.Drawing.Point(32, 316)
		Me._optIntervalo_1.Name = "_optIntervalo_1"
		Me._optIntervalo_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optIntervalo_1.Size = New System.Drawing.Size(129, 17)
		Me._optIntervalo_1.TabIndex = 40
		Me._optIntervalo_1.TabStop = True
		Me._optIntervalo_1.Text = "Intervalo descontínuo"
		Me._optIntervalo_1.UseVisualStyleBackColor = False
		'
		'_optIntervalo_0
		'
		Me._optIntervalo_0.AutoSize = True
		Me._optIntervalo_0.BackColor = System.Drawing.SystemColors.Control
		Me._optIntervalo_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optIntervalo_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optIntervalo_0.Location = New System.Drawing.Point(32, 112)
		Me._optIntervalo_0.Name = "_optIntervalo_0"
		Me._optIntervalo_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optIntervalo_0.Size = New System.Drawing.Size(112, 17)
		Me._optIntervalo_0.TabIndex = 13
		Me._optIntervalo_0.TabStop = True
		Me._optIntervalo_0.Text = "Intervalo contínuo"
		Me._optIntervalo_0.UseVisualStyleBackColor = False
		'
		'_fraIntervalo_1
		'
		Me._fraIntervalo_1.BackColor = System.Drawing.SystemColors.Control
		Me._fraIntervalo_1.Controls.Add(Me._txtLista_4)
		Me._fraIntervalo_1.Controls.Add(Me._txtLista_3)
		Me._fraIntervalo_1.Controls.Add(Me._txtLista_2)
		Me._fraIntervalo_1.Controls.Add(Me._txtLista_1)
		Me._fraIntervalo_1.Controls.Add(Me._txtLista_5)
		Me._fraIntervalo_1.Controls.Add(Me._txtLista_0)
		Me._fraIntervalo_1.Controls.Add(Me._lblSelecao_13)
		Me._fraIntervalo_1.Controls.Add(Me._lblSelecao_12)
		Me._fraIntervalo_1.Controls.Add(Me._lblSelecao_11)
		Me._fraIntervalo_1.Controls.Add(Me._lblSelecao_10)
		Me._fraIntervalo_1.Controls.Add(Me._lblSelecao_14)
		Me._fraIntervalo_1.Controls.Add(Me._lblSelecao_9)
		Me._fraIntervalo_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._fraIntervalo_1.Location = New System.Drawing.Point(16, 316)
		Me._fraIntervalo_1.Name = "_fraIntervalo_1"
		Me._fraIntervalo_1.Padding = New System.Windows.Forms.Padding(0)
		Me._fraIntervalo_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraIntervalo_1.Size = New System.Drawing.Size(361, 153)
		Me._fraIntervalo_1.TabIndex = 41
		Me._fraIntervalo_1.TabStop = False
		Me._fraIntervalo_1.Visible = False
		'
		'_txtLista_4
		'
		Me._txtLista_4.AcceptsReturn = True
		Me._txtLista_4.BackColor = System.Drawing.SystemColors.Window
		Me._txtLista_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLista_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLista_4.Location = New System.Drawing.Point(120, 104)
		Me._txtLista_4.MaxLength = 0
		Me._txtLista_4.Name = "_txtLista_4"
		Me._txtLista_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLista_4.Size = New System.Drawing.Size(225, 20)
		Me._txtLista_4.TabIndex = 51
		Me._txtLista_4.Tag = "Sindicato"
		'
		'_txtLista_3
		'
		Me._txtLista_3.AcceptsReturn = True
		Me._txtLista_3.BackColor = System.Drawing.SystemColors.Window
		Me._txtLista_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLista_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLista_3.Location = New System.Drawing.Point(120, 84)
		Me._txtLista_3.MaxLength = 0
		Me._txtLista_3.Name = "_txtLista_3"
		Me._txtLista_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLista_3.Size = New System.Drawing.Size(225, 20)
		Me._txtLista_3.TabIndex = 49
		Me._txtLista_3.Tag = "Sindicato"
		'
		'_txtLista_2
		'
		Me._txtLista_2.AcceptsReturn = True
		Me._txtLista_2.BackColor = System.Drawing.SystemColors.Window
		Me._txtLista_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLista_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLista_2.Location = New System.Drawing.Point(120, 64)
		Me._txtLista_2.MaxLength = 0
		Me._txtLista_2.Name = "_txtLista_2"
		Me._txtLista_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLista_2.Size = New System.Drawing.Size(225, 20)
		Me._txtLista_2.TabIndex = 47
		Me._txtLista_2.Tag = "Cargo"
		'
		'_txtLista_1
		'
		Me._txtLista_1.AcceptsReturn = True
		Me._txtLista_1.BackColor = System.Drawing.SystemColors.Window
		Me._txtLista_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLista_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLista_1.Location = New System.Drawing.Point(120, 44)
		Me._txtLista_1.MaxLength = 0
		Me._txtLista_1.Name = "_txtLista_1"
		Me._txtLista_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLista_1.Size = New System.Drawing.Size(225, 20)
		Me._txtLista_1.TabIndex = 45
		Me._txtLista_1.Tag = "Departamento"
		'
		'_txtLista_5
		'
		Me._txtLista_5.AcceptsReturn = True
		Me._txtLista_5.BackColor = System.Drawing.SystemColors.Window
		Me._txtLista_5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLista_5.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLista_5.Location = New System.Drawing.Point(120, 124)
		Me._txtLista_5.MaxLength = 0
		Me._txtLista_5.Name = "_txtLista_5"
		Me._txtLista_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLista_5.Size = New System.Drawing.Size(225, 20)
		Me._txtLista_5.TabIndex = 53
		Me._txtLista_5.Tag = "Matricula"
		'
		'_txtLista_0
		'
		Me._txtLista_0.AcceptsReturn = True
		Me._txtLista_0.BackColor = System.Drawing.SystemColors.Window
		Me._txtLista_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtLista_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtLista_0.Location = New System.Drawing.Point(120, 24)
		Me._txtLista_0.MaxLength = 0
		Me._txtLista_0.Name = "_txtLista_0"
		Me._txtLista_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtLista_0.Size = New System.Drawing.Size(225, 20)
		Me._txtLista_0.TabIndex = 43
		Me._txtLista_0.Tag = "Empresa"
		'
		'_lblSelecao_13
		'
		Me._lblSelecao_13.BackColor = System.Drawing.SystemColors.Control
		Me._lblSelecao_13.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelecao_13.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelecao_13.Location = New System.Drawing.Point(11, 106)
		Me._lblSelecao_13.Name = "_lblSelecao_13"
		Me._lblSelecao_13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelecao_13.Size = New System.Drawing.Size(97, 15)
		Me._lblSelecao_13.TabIndex = 50
		Me._lblSelecao_13.Text = "Lista de Horários:"
		Me._lblSelecao_13.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_lblSelecao_12
		'
		Me._lblSelecao_12.BackColor = System.Drawing.SystemColors.Control
		Me._lblSelecao_12.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelecao_12.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelecao_12.Location = New System.Drawing.Point(7, 86)
		Me._lblSelecao_12.Name = "_lblSelecao_12"
		Me._lblSelecao_12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelecao_12.Size = New System.Drawing.Size(101, 15)
		Me._lblSelecao_12.TabIndex = 48
		Me._lblSelecao_12.Text = "Lista de Sindicatos:"
		Me._lblSelecao_12.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_lblSelecao_11
		'
		Me._lblSelecao_11.BackColor = System.Drawing.SystemColors.Control
		Me._lblSelecao_11.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelecao_11.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelecao_11.Location = New System.Drawing.Point(11, 66)
		Me._lblSelecao_11.Name = "_lblSelecao_11"
		Me._lblSelecao_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelecao_11.Size = New System.Drawing.Size(97, 15)
		Me._lblSelecao_11.TabIndex = 46
		Me._lblSelecao_11.Text = "Lista de Cargos:"
		Me._lblSelecao_11.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_lblSelecao_10
		'
		Me._lblSelecao_10.BackColor = System.Drawing.SystemColors.Control
		Me._lblSelecao_10.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelecao_10.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelecao_10.Location = New System.Drawing.Point(11, 46)
		Me._lblSelecao_10.Name = "_lblSelecao_10"
		Me._lblSelecao_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelecao_10.Size = New System.Drawing.Size(97, 15)
		Me._lblSelecao_10.TabIndex = 44
		Me._lblSelecao_10.Text = "Lista de Deptos:"
		Me._lblSelecao_10.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_lblSelecao_14
		'
		Me._lblSelecao_14.BackColor = System.Drawing.SystemColors.Control
		Me._lblSelecao_14.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelecao_14.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelecao_14.Location = New System.Drawing.Point(7, 126)
		Me._lblSelecao_14.Name = "_lblSelecao_14"
		Me._lblSelecao_14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelecao_14.Size = New System.Drawing.Size(101, 15)
		Me._lblSelecao_14.TabIndex = 52
		Me._lblSelecao_14.Text = "Lista de Matrículas:"
		Me._lblSelecao_14.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_lblSelecao_9
		'
		Me._lblSelecao_9.BackColor = System.Drawing.SystemColors.Control
		Me._lblSelecao_9.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelecao_9.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelecao_9.Location = New System.Drawing.Point(11, 26)
		Me._lblSelecao_9.Name = "_lblSelecao_9"
		Me._lblSelecao_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelecao_9.Size = New System.Drawing.Size(97, 15)
		Me._lblSelecao_9.TabIndex = 42
		Me._lblSelecao_9.Text = "Lista de Empresas:"
		Me._lblSelecao_9.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_fraIntervalo_0
		'
		Me._fraIntervalo_0.BackColor = System.Drawing.SystemColors.Control
		Me._fraIntervalo_0.Controls.Add(Me._txtIntervalo_8)
		Me._fraIntervalo_0.Controls.Add(Me._txtIntervalo_9)
		Me._fraIntervalo_0.Controls.Add(Me._txtIntervalo_7)
		Me._fraIntervalo_0.Controls.Add(Me._txtIntervalo_6)
		Me._fraIntervalo_0.Controls.Add(Me._txtIntervalo_4)
		Me._fraIntervalo_0.Controls.Add(Me._txtIntervalo_5)
		Me._fraIntervalo_0.Controls.Add(Me._optCampo_1)
		Me._fraIntervalo_0.Controls.Add(Me._optCampo_0)
		Me._fraIntervalo_0.Controls.Add(Me._txtIntervalo_13)
		Me._fraIntervalo_0.Controls.Add(Me._txtIntervalo_12)
		Me._fraIntervalo_0.Controls.Add(Me._txtIntervalo_11)
		Me._fraIntervalo_0.Controls.Add(Me._txtIntervalo_10)
		Me._fraIntervalo_0.Controls.Add(Me._txtIntervalo_3)
		Me._fraIntervalo_0.Controls.Add(Me._txtIntervalo_2)
		Me._fraIntervalo_0.Controls.Add(Me._txtIntervalo_1)
		Me._fraIntervalo_0.Controls.Add(Me._txtIntervalo_0)
		Me._fraIntervalo_0.Controls.Add(Me._lblSelecao_6)
		Me._fraIntervalo_0.Controls.Add(Me._lblSelecao_5)
		Me._fraIntervalo_0.Controls.Add(Me._lblSelecao_4)
		Me._fraIntervalo_0.Controls.Add(Me._lblSelecao_8)
		Me._fraIntervalo_0.Controls.Add(Me._lblSelecao_7)
		Me._fraIntervalo_0.Controls.Add(Me._lblSelecao_0)
		Me._fraIntervalo_0.Controls.Add(Me._lblSelecao_3)
		Me._fraIntervalo_0.Controls.Add(Me._lblSelecao_1)
		Me._fraIntervalo_0.Controls.Add(Me._lblSelecao_2)
		Me._fraIntervalo_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._fraIntervalo_0.Location = New System.Drawing.Point(16, 112)
		Me._fraIntervalo_0.Name = "_fraIntervalo_0"
		Me._fraIntervalo_0.Padding = New System.Windows.Forms.Padding(0)
		Me._fraIntervalo_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._fraIntervalo_0.Size = New System.Drawing.Size(361, 189)
		Me._fraIntervalo_0.TabIndex = 14
		Me._fraIntervalo_0.TabStop = False
		Me._fraIntervalo_0.Visible = False
		'
		'_txtIntervalo_8
		'
		Me._txtIntervalo_8.AcceptsReturn = True
		Me._txtIntervalo_8.BackColor = System.Drawing.SystemColors.Window
		Me._txtIntervalo_8.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtIntervalo_8.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtIntervalo_8.Location = New System.Drawing.Point(96, 120)
		Me._txtIntervalo_8.MaxLength = 3
		Me._txtIntervalo_8.Name = "_txtIntervalo_8"
		Me._txtIntervalo_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtIntervalo_8.Size = New System.Drawing.Size(38, 20)
		Me._txtIntervalo_8.TabIndex = 30
		'
		'_txtIntervalo_9
		'
		Me._txtIntervalo_9.AcceptsReturn = True
		Me._txtIntervalo_9.BackColor = System.Drawing.SystemColors.Window
		Me._txtIntervalo_9.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtIntervalo_9.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtIntervalo_9.Location = New System.Drawing.Point(208, 120)
		Me._txtIntervalo_9.MaxLength = 3
		Me._txtIntervalo_9.Name = "_txtIntervalo_9"
		Me._txtIntervalo_9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtIntervalo_9.Size = New System.Drawing.Size(38, 20)
		Me._txtIntervalo_9.TabIndex = 31
		'
		'_txtIntervalo_7
		'
		Me._txtIntervalo_7.AcceptsReturn = True
		Me._txtIntervalo_7.BackColor = System.Drawing.SystemColors.Window
		Me._txtIntervalo_7.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtIntervalo_7.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtIntervalo_7.Location = New System.Drawing.Point(208, 100)
		Me._txtIntervalo_7.MaxLength = 3
		Me._txtIntervalo_7.Name = "_txtIntervalo_7"
		Me._txtIntervalo_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtIntervalo_7.Size = New System.Drawing.Size(38, 20)
		Me._txtIntervalo_7.TabIndex = 28
		'
		'_txtIntervalo_6
		'
		Me._txtIntervalo_6.AcceptsReturn = True
		Me._txtIntervalo_6.BackColor = System.Drawing.SystemColors.Window
		Me._txtIntervalo_6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtIntervalo_6.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtIntervalo_6.Location = New System.Drawing.Point(96, 100)
		Me._txtIntervalo_6.MaxLength = 3
		Me._txtIntervalo_6.Name = "_txtIntervalo_6"
		Me._txtIntervalo_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtIntervalo_6.Size = New System.Drawing.Size(38, 20)
		Me._txtIntervalo_6.TabIndex = 27
		'
		'_txtIntervalo_4
		'
		Me._txtIntervalo_4.AcceptsReturn = True
		Me._txtIntervalo_4.BackColor = System.Drawing.SystemColors.Window
		Me._txtIntervalo_4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtIntervalo_4.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtIntervalo_4.Location = New System.Drawing.Point(96, 80)
		Me._txtIntervalo_4.MaxLength = 4
		Me._txtIntervalo_4.Name = "_txtIntervalo_4"
		Me._txtIntervalo_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtIntervalo_4.Size = New System.Drawing.Size(38, 20)
		Me._txtIntervalo_4.TabIndex = 24
		'
		'_txtIntervalo_5
		'
		Me._txtIntervalo_5.AcceptsReturn = True
		Me._txtIntervalo_5.BackColor = System.Drawing.SystemColors.Window
		Me._txtIntervalo_5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtIntervalo_5.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtIntervalo_5.Location = New System.Drawing.Point(208, 80)
		Me._txtIntervalo_5.MaxLength = 4
		Me._txtIntervalo_5.Name = "_txtIntervalo_5"
		Me._txtIntervalo_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtIntervalo_5.Size = New System.Drawing.Size(38, 20)
		Me._txtIntervalo_5.TabIndex = 25
		'
		'_optCampo_1
		'
		Me._optCampo_1.BackColor = System.Drawing.SystemColors.Control
		Me._optCampo_1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me._optCampo_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._optCampo_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optCampo_1.Location = New System.Drawing.Point(72, 162)
		Me._optCampo_1.Name = "_optCampo_1"
		Me._optCampo_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optCampo_1.Size = New System.Drawing.Size(20, 17)
		Me._optCampo_1.TabIndex = 34
		Me._optCampo_1.TabStop = True
		Me._optCampo_1.Text = " "
		Me._optCampo_1.UseVisualStyleBackColor = False
		'
		'_optCampo_0
		'
		Me._optCampo_0.BackColor = System.Drawing.SystemColors.Control
		Me._optCampo_0.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me._optCampo_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._optCampo_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._optCampo_0.Location = New System.Drawing.Point(72, 142)
		Me._optCampo_0.Name = "_optCampo_0"
		Me._optCampo_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._optCampo_0.Size = New System.Drawing.Size(20, 17)
		Me._optCampo_0.TabIndex = 33
		Me._optCampo_0.TabStop = True
		Me._optCampo_0.Text = " "
		Me._optCampo_0.UseVisualStyleBackColor = False
		'
		'_txtIntervalo_13
		'
		Me._txtIntervalo_13.AcceptsReturn = True
		Me._txtIntervalo_13.BackColor = System.Drawing.SystemColors.Window
		Me._txtIntervalo_13.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtIntervalo_13.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtIntervalo_13.Location = New System.Drawing.Point(208, 160)
		Me._txtIntervalo_13.MaxLength = 0
		Me._txtIntervalo_13.Name = "_txtIntervalo_13"
		Me._txtIntervalo_13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtIntervalo_13.Size = New System.Drawing.Size(105, 20)
		Me._txtIntervalo_13.TabIndex = 39
		'
		'_txtIntervalo_12
		'
		Me._txtIntervalo_12.AcceptsReturn = True
		Me._txtIntervalo_12.BackColor = System.Drawing.SystemColors.Window
		Me._txtIntervalo_12.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtIntervalo_12.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtIntervalo_12.Location = New System.Drawing.Point(96, 160)
		Me._txtIntervalo_12.MaxLength = 0
		Me._txtIntervalo_12.Name = "_txtIntervalo_12"
		Me._txtIntervalo_12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtIntervalo_12.Size = New System.Drawing.Size(105, 20)
		Me._txtIntervalo_12.TabIndex = 38
		'
		'_txtIntervalo_11
		'
		Me._txtIntervalo_11.AcceptsReturn = True
		Me._txtIntervalo_11.BackColor = System.Drawing.SystemColors.Window
		Me._txtIntervalo_11.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtIntervalo_11.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtIntervalo_11.Location = New System.Drawing.Point(208, 140)
		Me._txtIntervalo_11.MaxLength = 6
		Me._txtIntervalo_11.Name = "_txtIntervalo_11"
		Me._txtIntervalo_11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtIntervalo_11.Size = New System.Drawing.Size(46, 20)
		Me._txtIntervalo_11.TabIndex = 36
		'
		'_txtIntervalo_10
		'
		Me._txtIntervalo_10.AcceptsReturn = True
		Me._txtIntervalo_10.BackColor = System.Drawing.SystemColors.Window
		Me._txtIntervalo_10.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtIntervalo_10.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtIntervalo_10.Location = New System.Drawing.Point(96, 140)
		Me._txtIntervalo_10.MaxLength = 6
		Me._txtIntervalo_10.Name = "_txtIntervalo_10"
		Me._txtIntervalo_10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtIntervalo_10.Size = New System.Drawing.Size(46, 20)
		Me._txtIntervalo_10.TabIndex = 35
		'
		'_txtIntervalo_3
		'
		Me._txtIntervalo_3.AcceptsReturn = True
		Me._txtIntervalo_3.BackColor = System.Drawing.SystemColors.Window
		Me._txtIntervalo_3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtIntervalo_3.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtIntervalo_3.Location = New System.Drawing.Point(208, 60)
		Me._txtIntervalo_3.MaxLength = 6
		Me._txtIntervalo_3.Name = "_txtIntervalo_3"
		Me._txtIntervalo_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtIntervalo_3.Size = New System.Drawing.Size(46, 20)
		Me._txtIntervalo_3.TabIndex = 22
		'
		'_txtIntervalo_2
		'
		Me._txtIntervalo_2.AcceptsReturn = True
		Me._txtIntervalo_2.BackColor = System.Drawing.SystemColors.Window
		Me._txtIntervalo_2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtIntervalo_2.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtIntervalo_2.Location = New System.Drawing.Point(96, 60)
		Me._txtIntervalo_2.MaxLength = 6
		Me._txtIntervalo_2.Name = "_txtIntervalo_2"
		Me._txtIntervalo_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtIntervalo_2.Size = New System.Drawing.Size(46, 20)
		Me._txtIntervalo_2.TabIndex = 21
		'
		'_txtIntervalo_1
		'
		Me._txtIntervalo_1.AcceptsReturn = True
		Me._txtIntervalo_1.BackColor = System.Drawing.SystemColors.Window
		Me._txtIntervalo_1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtIntervalo_1.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtIntervalo_1.Location = New System.Drawing.Point(208, 40)
		Me._txtIntervalo_1.MaxLength = 3
		Me._txtIntervalo_1.Name = "_txtIntervalo_1"
		Me._txtIntervalo_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtIntervalo_1.Size = New System.Drawing.Size(38, 20)
		Me._txtIntervalo_1.TabIndex = 19
		'
		'_txtIntervalo_0
		'
		Me._txtIntervalo_0.AcceptsReturn = True
		Me._txtIntervalo_0.BackColor = System.Drawing.SystemColors.Window
		Me._txtIntervalo_0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me._txtIntervalo_0.ForeColor = System.Drawing.SystemColors.WindowText
		Me._txtIntervalo_0.Location = New System.Drawing.Point(96, 40)
		Me._txtIntervalo_0.MaxLength = 3
		Me._txtIntervalo_0.Name = "_txtIntervalo_0"
		Me._txtIntervalo_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._txtIntervalo_0.Size = New System.Drawing.Size(38, 20)
		Me._txtIntervalo_0.TabIndex = 17
		'
		'_lblSelecao_6
		'
		Me._lblSelecao_6.BackColor = System.Drawing.SystemColors.Control
		Me._lblSelecao_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelecao_6.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelecao_6.Location = New System.Drawing.Point(16, 122)
		Me._lblSelecao_6.Name = "_lblSelecao_6"
		Me._lblSelecao_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelecao_6.Size = New System.Drawing.Size(53, 15)
		Me._lblSelecao_6.TabIndex = 29
		Me._lblSelecao_6.Text = "Horário:"
		Me._lblSelecao_6.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_lblSelecao_5
		'
		Me._lblSelecao_5.BackColor = System.Drawing.SystemColors.Control
		Me._lblSelecao_5.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelecao_5.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelecao_5.Location = New System.Drawing.Point(16, 102)
		Me._lblSelecao_5.Name = "_lblSelecao_5"
		Me._lblSelecao_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelecao_5.Size = New System.Drawing.Size(53, 15)
		Me._lblSelecao_5.TabIndex = 26
		Me._lblSelecao_5.Text = "Sindicato:"
		Me._lblSelecao_5.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_lblSelecao_4
		'
		Me._lblSelecao_4.BackColor = System.Drawing.SystemColors.Control
		Me._lblSelecao_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelecao_4.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelecao_4.Location = New System.Drawing.Point(16, 82)
		Me._lblSelecao_4.Name = "_lblSelecao_4"
		Me._lblSelecao_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelecao_4.Size = New System.Drawing.Size(53, 15)
		Me._lblSelecao_4.TabIndex = 23
		Me._lblSelecao_4.Text = "Cargo:"
		Me._lblSelecao_4.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_lblSelecao_8
		'
		Me._lblSelecao_8.BackColor = System.Drawing.SystemColors.Control
		Me._lblSelecao_8.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelecao_8.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelecao_8.Location = New System.Drawing.Point(16, 162)
		Me._lblSelecao_8.Name = "_lblSelecao_8"
		Me._lblSelecao_8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelecao_8.Size = New System.Drawing.Size(53, 15)
		Me._lblSelecao_8.TabIndex = 37
		Me._lblSelecao_8.Text = "Nome:"
		Me._lblSelecao_8.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_lblSelecao_7
		'
		Me._lblSelecao_7.BackColor = System.Drawing.SystemColors.Control
		Me._lblSelecao_7.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelecao_7.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelecao_7.Location = New System.Drawing.Point(16, 142)
		Me._lblSelecao_7.Name = "_lblSelecao_7"
		Me._lblSelecao_7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelecao_7.Size = New System.Drawing.Size(53, 15)
		Me._lblSelecao_7.TabIndex = 32
		Me._lblSelecao_7.Text = "Matrícula:"
		Me._lblSelecao_7.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_lblSelecao_0
		'
		Me._lblSelecao_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblSelecao_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelecao_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelecao_0.Location = New System.Drawing.Point(96, 24)
		Me._lblSelecao_0.Name = "_lblSelecao_0"
		Me._lblSelecao_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelecao_0.Size = New System.Drawing.Size(38, 15)
		Me._lblSelecao_0.TabIndex = 16
		Me._lblSelecao_0.Text = "Inicial:"
		'
		'_lblSelecao_3
		'
		Me._lblSelecao_3.BackColor = System.Drawing.SystemColors.Control
		Me._lblSelecao_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelecao_3.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelecao_3.Location = New System.Drawing.Point(16, 62)
		Me._lblSelecao_3.Name = "_lblSelecao_3"
		Me._lblSelecao_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelecao_3.Size = New System.Drawing.Size(53, 15)
		Me._lblSelecao_3.TabIndex = 20
		Me._lblSelecao_3.Text = "Depto:"
		Me._lblSelecao_3.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'_lblSelecao_1
		'
		Me._lblSelecao_1.BackColor = System.Drawing.SystemColors.Control
		Me._lblSelecao_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelecao_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelecao_1.Location = New System.Drawing.Point(208, 24)
		Me._lblSelecao_1.Name = "_lblSelecao_1"
		Me._lblSelecao_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelecao_1.Size = New System.Drawing.Size(30, 15)
		Me._lblSelecao_1.TabIndex = 18
		Me._lblSelecao_1.Text = "Final:"
		'
		'_lblSelecao_2
		'
		Me._lblSelecao_2.BackColor = System.Drawing.SystemColors.Control
		Me._lblSelecao_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblSelecao_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me._lblSelecao_2.Location = New System.Drawing.Point(16, 42)
		Me._lblSelecao_2.Name = "_lblSelecao_2"
		Me._lblSelecao_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblSelecao_2.Size = New System.Drawing.Size(53, 15)
		Me._lblSelecao_2.TabIndex = 15
		Me._lblSelecao_2.Text = "Empresa:"
		Me._lblSelecao_2.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'cmdPadrao
		'
		Me.cmdPadrao.AutoSize = True
		Me.cmdPadrao.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPadrao.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPadrao.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPadrao.Location = New System.Drawing.Point(16, 606)
		Me.cmdPadrao.Name = "cmdPadrao"
		Me.cmdPadrao.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPadrao.Size = New System.Drawing.Size(65, 23)
		Me.cmdPadrao.TabIndex = 54
		Me.cmdPadrao.Text = "&Padrão"
		Me.cmdPadrao.UseVisualStyleBackColor = False
		Me.cmdPadrao.Visible = False
		'
		'frmComboSelecao
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancelar
		Me.ClientSize = New System.Drawing.Size(425, 636)
		Me.ControlBox = False
		Me.Controls.Add(Me.cmdAjuda)
		Me.Controls.Add(Me._optSelecao_1)
		Me.Controls.Add(Me._optSelecao_3)
		Me.Controls.Add(Me.cmdCancelar)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me._optSelecao_0)
		Me.Controls.Add(Me._optSelecao_2)
		Me.Controls.Add(Me.fraCustom)
		Me.Controls.Add(Me.cmdPadrao)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(1, 1)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = mcstrNomeModulo
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.fraCustom.ResumeLayout(False)
		Me.fraCustom.PerformLayout()
		Me.fraSalarios.ResumeLayout(False)
		Me._fraIntervalo_1.ResumeLayout(False)
		Me._fraIntervalo_1.PerformLayout()
		Me._fraIntervalo_0.ResumeLayout(False)
		Me._fraIntervalo_0.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
