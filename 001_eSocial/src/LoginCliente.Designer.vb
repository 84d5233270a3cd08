<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginCliente
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoginCliente))
        Me.lblIdentCliente = New System.Windows.Forms.Label()
        Me.lblSenhaCliente = New System.Windows.Forms.Label()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.grpCliente = New System.Windows.Forms.GroupBox()
        Me.optCpf = New System.Windows.Forms.RadioButton()
        Me.optCnpj = New System.Windows.Forms.RadioButton()
        Me.mskIdentCliente = New System.Windows.Forms.MaskedTextBox()
        Me.txtSenhaCliente = New System.Windows.Forms.TextBox()
        Me.picIdentCliente = New System.Windows.Forms.PictureBox()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.grpCliente.SuspendLayout()
        CType(Me.picIdentCliente, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblIdentCliente
        '
        Me.lblIdentCliente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIdentCliente.Location = New System.Drawing.Point(129, 68)
        Me.lblIdentCliente.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblIdentCliente.Name = "lblIdentCliente"
        Me.lblIdentCliente.Size = New System.Drawing.Size(67, 16)
        Me.lblIdentCliente.TabIndex = 2
        Me.lblIdentCliente.Text = "CNPJ:"
        Me.lblIdentCliente.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSenhaCliente
        '
        Me.lblSenhaCliente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSenhaCliente.Location = New System.Drawing.Point(129, 101)
        Me.lblSenhaCliente.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSenhaCliente.Name = "lblSenhaCliente"
        Me.lblSenhaCliente.Size = New System.Drawing.Size(67, 16)
        Me.lblSenhaCliente.TabIndex = 4
        Me.lblSenhaCliente.Text = "Senha:"
        Me.lblSenhaCliente.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnCancelar
        '
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Location = New System.Drawing.Point(400, 165)
        Me.btnCancelar.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(133, 36)
        Me.btnCancelar.TabIndex = 2
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(249, 165)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(140, 36)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'grpCliente
        '
        Me.grpCliente.Controls.Add(Me.optCpf)
        Me.grpCliente.Controls.Add(Me.optCnpj)
        Me.grpCliente.Controls.Add(Me.mskIdentCliente)
        Me.grpCliente.Controls.Add(Me.txtSenhaCliente)
        Me.grpCliente.Controls.Add(Me.picIdentCliente)
        Me.grpCliente.Controls.Add(Me.lblIdentCliente)
        Me.grpCliente.Controls.Add(Me.lblSenhaCliente)
        Me.grpCliente.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpCliente.Location = New System.Drawing.Point(21, 20)
        Me.grpCliente.Margin = New System.Windows.Forms.Padding(4)
        Me.grpCliente.Name = "grpCliente"
        Me.grpCliente.Padding = New System.Windows.Forms.Padding(4)
        Me.grpCliente.Size = New System.Drawing.Size(512, 137)
        Me.grpCliente.TabIndex = 0
        Me.grpCliente.TabStop = False
        Me.grpCliente.Text = "Identificação do cliente"
        '
        'optCpf
        '
        Me.optCpf.AutoSize = True
        Me.optCpf.Location = New System.Drawing.Point(291, 33)
        Me.optCpf.Name = "optCpf"
        Me.optCpf.Size = New System.Drawing.Size(55, 21)
        Me.optCpf.TabIndex = 1
        Me.optCpf.TabStop = True
        Me.optCpf.Text = "CPF"
        Me.optCpf.UseVisualStyleBackColor = True
        '
        'optCnpj
        '
        Me.optCnpj.AutoSize = True
        Me.optCnpj.Location = New System.Drawing.Point(203, 33)
        Me.optCnpj.Name = "optCnpj"
        Me.optCnpj.Size = New System.Drawing.Size(64, 21)
        Me.optCnpj.TabIndex = 0
        Me.optCnpj.TabStop = True
        Me.optCnpj.Text = "CNPJ"
        Me.optCnpj.UseVisualStyleBackColor = True
        '
        'mskIdentCliente
        '
        Me.mskIdentCliente.Location = New System.Drawing.Point(203, 65)
        Me.mskIdentCliente.Name = "mskIdentCliente"
        Me.mskIdentCliente.Size = New System.Drawing.Size(179, 23)
        Me.mskIdentCliente.TabIndex = 3
        Me.mskIdentCliente.TextMaskFormat = System.Windows.Forms.MaskFormat.IncludePrompt
        '
        'txtSenhaCliente
        '
        Me.txtSenhaCliente.AcceptsReturn = True
        Me.txtSenhaCliente.Location = New System.Drawing.Point(203, 98)
        Me.txtSenhaCliente.Margin = New System.Windows.Forms.Padding(4)
        Me.txtSenhaCliente.MaxLength = 8
        Me.txtSenhaCliente.Name = "txtSenhaCliente"
        Me.txtSenhaCliente.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSenhaCliente.Size = New System.Drawing.Size(116, 23)
        Me.txtSenhaCliente.TabIndex = 5
        '
        'picIdentCliente
        '
        Me.picIdentCliente.Image = CType(resources.GetObject("picIdentCliente.Image"), System.Drawing.Image)
        Me.picIdentCliente.Location = New System.Drawing.Point(24, 33)
        Me.picIdentCliente.Margin = New System.Windows.Forms.Padding(4)
        Me.picIdentCliente.Name = "picIdentCliente"
        Me.picIdentCliente.Size = New System.Drawing.Size(48, 48)
        Me.picIdentCliente.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picIdentCliente.TabIndex = 9
        Me.picIdentCliente.TabStop = False
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'LoginCliente
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(555, 215)
        Me.Controls.Add(Me.grpCliente)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancelar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "LoginCliente"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Login do cliente"
        Me.grpCliente.ResumeLayout(False)
        Me.grpCliente.PerformLayout()
        CType(Me.picIdentCliente, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblIdentCliente As System.Windows.Forms.Label
    Friend WithEvents lblSenhaCliente As System.Windows.Forms.Label
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents grpCliente As System.Windows.Forms.GroupBox
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents picIdentCliente As System.Windows.Forms.PictureBox
    Friend WithEvents txtSenhaCliente As System.Windows.Forms.TextBox
    Friend WithEvents optCpf As System.Windows.Forms.RadioButton
    Friend WithEvents optCnpj As System.Windows.Forms.RadioButton
    Friend WithEvents mskIdentCliente As System.Windows.Forms.MaskedTextBox
End Class
