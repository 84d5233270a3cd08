<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSenhaEntrada
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.fraMoldura = New System.Windows.Forms.GroupBox()
        Me.dtpDataDia = New System.Windows.Forms.DateTimePicker()
        Me.txtSenhaUsuario = New System.Windows.Forms.TextBox()
        Me.txtNomeUsuario = New System.Windows.Forms.TextBox()
        Me.txtNomeEmpresa = New System.Windows.Forms.TextBox()
        Me.txtSenha = New System.Windows.Forms.TextBox()
        Me._lblEntrada_4 = New System.Windows.Forms.Label()
        Me._lblEntrada_3 = New System.Windows.Forms.Label()
        Me._lblEntrada_2 = New System.Windows.Forms.Label()
        Me._lblEntrada_1 = New System.Windows.Forms.Label()
        Me._lblEntrada_0 = New System.Windows.Forms.Label()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.fraMoldura.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraMoldura
        '
        Me.fraMoldura.BackColor = System.Drawing.SystemColors.Control
        Me.fraMoldura.Controls.Add(Me.dtpDataDia)
        Me.fraMoldura.Controls.Add(Me.txtSenhaUsuario)
        Me.fraMoldura.Controls.Add(Me.txtNomeUsuario)
        Me.fraMoldura.Controls.Add(Me.txtNomeEmpresa)
        Me.fraMoldura.Controls.Add(Me.txtSenha)
        Me.fraMoldura.Controls.Add(Me._lblEntrada_4)
        Me.fraMoldura.Controls.Add(Me._lblEntrada_3)
        Me.fraMoldura.Controls.Add(Me._lblEntrada_2)
        Me.fraMoldura.Controls.Add(Me._lblEntrada_1)
        Me.fraMoldura.Controls.Add(Me._lblEntrada_0)
        Me.fraMoldura.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraMoldura.Location = New System.Drawing.Point(11, 10)
        Me.fraMoldura.Margin = New System.Windows.Forms.Padding(4)
        Me.fraMoldura.Name = "fraMoldura"
        Me.fraMoldura.Padding = New System.Windows.Forms.Padding(0)
        Me.fraMoldura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraMoldura.Size = New System.Drawing.Size(631, 201)
        Me.fraMoldura.TabIndex = 1
        Me.fraMoldura.TabStop = False
        '
        'dtpDataDia
        '
        Me.dtpDataDia.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDataDia.Location = New System.Drawing.Point(181, 68)
        Me.dtpDataDia.Name = "dtpDataDia"
        Me.dtpDataDia.Size = New System.Drawing.Size(109, 22)
        Me.dtpDataDia.TabIndex = 3
        '
        'txtSenhaUsuario
        '
        Me.txtSenhaUsuario.AcceptsReturn = True
        Me.txtSenhaUsuario.BackColor = System.Drawing.SystemColors.Window
        Me.txtSenhaUsuario.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSenhaUsuario.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSenhaUsuario.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSenhaUsuario.Location = New System.Drawing.Point(181, 145)
        Me.txtSenhaUsuario.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSenhaUsuario.MaxLength = 20
        Me.txtSenhaUsuario.Name = "txtSenhaUsuario"
        Me.txtSenhaUsuario.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSenhaUsuario.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSenhaUsuario.Size = New System.Drawing.Size(121, 22)
        Me.txtSenhaUsuario.TabIndex = 7
        '
        'txtNomeUsuario
        '
        Me.txtNomeUsuario.AcceptsReturn = True
        Me.txtNomeUsuario.BackColor = System.Drawing.SystemColors.Window
        Me.txtNomeUsuario.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNomeUsuario.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNomeUsuario.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtNomeUsuario.Location = New System.Drawing.Point(181, 108)
        Me.txtNomeUsuario.Margin = New System.Windows.Forms.Padding(4)
        Me.txtNomeUsuario.MaxLength = 30
        Me.txtNomeUsuario.Name = "txtNomeUsuario"
        Me.txtNomeUsuario.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNomeUsuario.Size = New System.Drawing.Size(257, 22)
        Me.txtNomeUsuario.TabIndex = 5
        '
        'txtNomeEmpresa
        '
        Me.txtNomeEmpresa.AcceptsReturn = True
        Me.txtNomeEmpresa.BackColor = System.Drawing.SystemColors.Control
        Me.txtNomeEmpresa.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNomeEmpresa.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNomeEmpresa.Location = New System.Drawing.Point(181, 30)
        Me.txtNomeEmpresa.Margin = New System.Windows.Forms.Padding(4)
        Me.txtNomeEmpresa.MaxLength = 0
        Me.txtNomeEmpresa.Name = "txtNomeEmpresa"
        Me.txtNomeEmpresa.ReadOnly = True
        Me.txtNomeEmpresa.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNomeEmpresa.Size = New System.Drawing.Size(432, 22)
        Me.txtNomeEmpresa.TabIndex = 1
        Me.txtNomeEmpresa.TabStop = False
        '
        'txtSenha
        '
        Me.txtSenha.AcceptsReturn = True
        Me.txtSenha.BackColor = System.Drawing.SystemColors.Window
        Me.txtSenha.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSenha.Enabled = False
        Me.txtSenha.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSenha.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSenha.Location = New System.Drawing.Point(488, 145)
        Me.txtSenha.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSenha.MaxLength = 10
        Me.txtSenha.Name = "txtSenha"
        Me.txtSenha.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSenha.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSenha.Size = New System.Drawing.Size(89, 22)
        Me.txtSenha.TabIndex = 9
        Me.txtSenha.Visible = False
        '
        '_lblEntrada_4
        '
        Me._lblEntrada_4.BackColor = System.Drawing.Color.Transparent
        Me._lblEntrada_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblEntrada_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblEntrada_4.Location = New System.Drawing.Point(16, 146)
        Me._lblEntrada_4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._lblEntrada_4.Name = "_lblEntrada_4"
        Me._lblEntrada_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblEntrada_4.Size = New System.Drawing.Size(156, 16)
        Me._lblEntrada_4.TabIndex = 6
        Me._lblEntrada_4.Text = "Senha:"
        Me._lblEntrada_4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_lblEntrada_3
        '
        Me._lblEntrada_3.BackColor = System.Drawing.Color.Transparent
        Me._lblEntrada_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblEntrada_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblEntrada_3.Location = New System.Drawing.Point(20, 110)
        Me._lblEntrada_3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._lblEntrada_3.Name = "_lblEntrada_3"
        Me._lblEntrada_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblEntrada_3.Size = New System.Drawing.Size(156, 16)
        Me._lblEntrada_3.TabIndex = 4
        Me._lblEntrada_3.Text = "Usuário:"
        Me._lblEntrada_3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_lblEntrada_2
        '
        Me._lblEntrada_2.BackColor = System.Drawing.Color.Transparent
        Me._lblEntrada_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblEntrada_2.Enabled = False
        Me._lblEntrada_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblEntrada_2.Location = New System.Drawing.Point(324, 146)
        Me._lblEntrada_2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._lblEntrada_2.Name = "_lblEntrada_2"
        Me._lblEntrada_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblEntrada_2.Size = New System.Drawing.Size(156, 16)
        Me._lblEntrada_2.TabIndex = 8
        Me._lblEntrada_2.Text = "Senha operacional:"
        Me._lblEntrada_2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me._lblEntrada_2.Visible = False
        '
        '_lblEntrada_1
        '
        Me._lblEntrada_1.AutoSize = True
        Me._lblEntrada_1.BackColor = System.Drawing.Color.Transparent
        Me._lblEntrada_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblEntrada_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblEntrada_1.Location = New System.Drawing.Point(12, 70)
        Me._lblEntrada_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._lblEntrada_1.Name = "_lblEntrada_1"
        Me._lblEntrada_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblEntrada_1.Size = New System.Drawing.Size(163, 17)
        Me._lblEntrada_1.TabIndex = 2
        Me._lblEntrada_1.Text = "Data do processamento:"
        Me._lblEntrada_1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_lblEntrada_0
        '
        Me._lblEntrada_0.BackColor = System.Drawing.Color.Transparent
        Me._lblEntrada_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblEntrada_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblEntrada_0.Location = New System.Drawing.Point(19, 32)
        Me._lblEntrada_0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._lblEntrada_0.Name = "_lblEntrada_0"
        Me._lblEntrada_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblEntrada_0.Size = New System.Drawing.Size(157, 16)
        Me._lblEntrada_0.TabIndex = 0
        Me._lblEntrada_0.Text = "Banco de dados:"
        Me._lblEntrada_0.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmdCancelar
        '
        Me.cmdCancelar.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancelar.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancelar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancelar.Location = New System.Drawing.Point(541, 219)
        Me.cmdCancelar.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancelar.Size = New System.Drawing.Size(100, 28)
        Me.cmdCancelar.TabIndex = 0
        Me.cmdCancelar.Text = "&Cancelar"
        Me.cmdCancelar.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(435, 219)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(100, 28)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "&OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'frmSenhaEntrada
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancelar
        Me.ClientSize = New System.Drawing.Size(655, 256)
        Me.Controls.Add(Me.fraMoldura)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmSenhaEntrada"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Welralix Informática - Abrindo banco de dados"
        Me.fraMoldura.ResumeLayout(False)
        Me.fraMoldura.PerformLayout()
        Me.ResumeLayout(False)

	End Sub
    Friend WithEvents txtSenhaUsuario As System.Windows.Forms.TextBox
    Friend WithEvents txtNomeUsuario As System.Windows.Forms.TextBox
    Friend WithEvents txtNomeEmpresa As System.Windows.Forms.TextBox
    Friend WithEvents txtSenha As System.Windows.Forms.TextBox
    Friend WithEvents _lblEntrada_4 As System.Windows.Forms.Label
    Friend WithEvents _lblEntrada_3 As System.Windows.Forms.Label
    Friend WithEvents _lblEntrada_2 As System.Windows.Forms.Label
    Friend WithEvents _lblEntrada_1 As System.Windows.Forms.Label
    Friend WithEvents _lblEntrada_0 As System.Windows.Forms.Label
    Friend WithEvents fraMoldura As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents dtpDataDia As System.Windows.Forms.DateTimePicker
End Class
