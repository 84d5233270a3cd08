<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RelListaRetorno
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.optAmbienteProducaoRestrita = New System.Windows.Forms.RadioButton()
        Me.optAmbienteProducao = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtMatricula = New System.Windows.Forms.TextBox()
        Me.optMatricula = New System.Windows.Forms.RadioButton()
        Me.optTodosFuncionarios = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chkSomenteDiferenca = New System.Windows.Forms.CheckBox()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancelar
        '
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Location = New System.Drawing.Point(344, 225)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(79, 23)
        Me.btnCancelar.TabIndex = 6
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(262, 225)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(79, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optAmbienteProducaoRestrita)
        Me.GroupBox2.Controls.Add(Me.optAmbienteProducao)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(411, 65)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Ambiente"
        '
        'optAmbienteProducaoRestrita
        '
        Me.optAmbienteProducaoRestrita.AutoSize = True
        Me.optAmbienteProducaoRestrita.Checked = True
        Me.optAmbienteProducaoRestrita.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAmbienteProducaoRestrita.Location = New System.Drawing.Point(236, 26)
        Me.optAmbienteProducaoRestrita.Margin = New System.Windows.Forms.Padding(2)
        Me.optAmbienteProducaoRestrita.Name = "optAmbienteProducaoRestrita"
        Me.optAmbienteProducaoRestrita.Size = New System.Drawing.Size(147, 17)
        Me.optAmbienteProducaoRestrita.TabIndex = 1
        Me.optAmbienteProducaoRestrita.TabStop = True
        Me.optAmbienteProducaoRestrita.Text = "Produção Restrita (testes)"
        Me.optAmbienteProducaoRestrita.UseVisualStyleBackColor = True
        '
        'optAmbienteProducao
        '
        Me.optAmbienteProducao.AutoSize = True
        Me.optAmbienteProducao.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAmbienteProducao.Location = New System.Drawing.Point(36, 26)
        Me.optAmbienteProducao.Margin = New System.Windows.Forms.Padding(2)
        Me.optAmbienteProducao.Name = "optAmbienteProducao"
        Me.optAmbienteProducao.Size = New System.Drawing.Size(107, 17)
        Me.optAmbienteProducao.TabIndex = 0
        Me.optAmbienteProducao.Text = "Produção (oficial)"
        Me.optAmbienteProducao.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtMatricula)
        Me.GroupBox3.Controls.Add(Me.optMatricula)
        Me.GroupBox3.Controls.Add(Me.optTodosFuncionarios)
        Me.GroupBox3.Location = New System.Drawing.Point(14, 83)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(409, 64)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Funcionários"
        '
        'txtMatricula
        '
        Me.txtMatricula.Enabled = False
        Me.txtMatricula.Location = New System.Drawing.Point(309, 29)
        Me.txtMatricula.Name = "txtMatricula"
        Me.txtMatricula.Size = New System.Drawing.Size(55, 20)
        Me.txtMatricula.TabIndex = 2
        '
        'optMatricula
        '
        Me.optMatricula.AutoSize = True
        Me.optMatricula.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optMatricula.Location = New System.Drawing.Point(236, 29)
        Me.optMatricula.Margin = New System.Windows.Forms.Padding(2)
        Me.optMatricula.Name = "optMatricula"
        Me.optMatricula.Size = New System.Drawing.Size(73, 17)
        Me.optMatricula.TabIndex = 1
        Me.optMatricula.Text = "Matrícula:"
        Me.optMatricula.UseVisualStyleBackColor = True
        '
        'optTodosFuncionarios
        '
        Me.optTodosFuncionarios.AutoSize = True
        Me.optTodosFuncionarios.Checked = True
        Me.optTodosFuncionarios.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optTodosFuncionarios.Location = New System.Drawing.Point(36, 29)
        Me.optTodosFuncionarios.Margin = New System.Windows.Forms.Padding(2)
        Me.optTodosFuncionarios.Name = "optTodosFuncionarios"
        Me.optTodosFuncionarios.Size = New System.Drawing.Size(55, 17)
        Me.optTodosFuncionarios.TabIndex = 0
        Me.optTodosFuncionarios.TabStop = True
        Me.optTodosFuncionarios.Text = "Todos"
        Me.optTodosFuncionarios.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkSomenteDiferenca)
        Me.GroupBox4.Location = New System.Drawing.Point(14, 155)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(409, 64)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Opções"
        '
        'chkSomenteDiferenca
        '
        Me.chkSomenteDiferenca.AutoSize = True
        Me.chkSomenteDiferenca.Location = New System.Drawing.Point(36, 28)
        Me.chkSomenteDiferenca.Name = "chkSomenteDiferenca"
        Me.chkSomenteDiferenca.Size = New System.Drawing.Size(156, 17)
        Me.chkSomenteDiferenca.TabIndex = 0
        Me.chkSomenteDiferenca.Text = "Imprimir somente diferenças"
        Me.chkSomenteDiferenca.UseVisualStyleBackColor = True
        '
        'RelListaRetorno
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(436, 264)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RelListaRetorno"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Lista retorno"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancelar As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents optAmbienteProducaoRestrita As RadioButton
    Friend WithEvents optAmbienteProducao As RadioButton
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents txtMatricula As TextBox
    Friend WithEvents optMatricula As RadioButton
    Friend WithEvents optTodosFuncionarios As RadioButton
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents chkSomenteDiferenca As CheckBox
End Class
