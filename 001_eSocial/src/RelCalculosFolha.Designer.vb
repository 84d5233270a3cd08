<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RelCalculosFolha
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtMatricula = New System.Windows.Forms.TextBox()
        Me.optMatricula = New System.Windows.Forms.RadioButton()
        Me.optTodosFuncionarios = New System.Windows.Forms.RadioButton()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optFGTS = New System.Windows.Forms.RadioButton()
        Me.optIRRF = New System.Windows.Forms.RadioButton()
        Me.optINSS = New System.Windows.Forms.RadioButton()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtMatricula)
        Me.GroupBox3.Controls.Add(Me.optMatricula)
        Me.GroupBox3.Controls.Add(Me.optTodosFuncionarios)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 11)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(410, 64)
        Me.GroupBox3.TabIndex = 1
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
        'btnCancelar
        '
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Location = New System.Drawing.Point(343, 166)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(79, 23)
        Me.btnCancelar.TabIndex = 4
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(260, 166)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(79, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optFGTS)
        Me.GroupBox1.Controls.Add(Me.optIRRF)
        Me.GroupBox1.Controls.Add(Me.optINSS)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 83)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(410, 78)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Imprimir"
        '
        'optFGTS
        '
        Me.optFGTS.AutoSize = True
        Me.optFGTS.Location = New System.Drawing.Point(318, 31)
        Me.optFGTS.Margin = New System.Windows.Forms.Padding(2)
        Me.optFGTS.Name = "optFGTS"
        Me.optFGTS.Size = New System.Drawing.Size(53, 17)
        Me.optFGTS.TabIndex = 2
        Me.optFGTS.Text = "FGTS"
        Me.optFGTS.UseVisualStyleBackColor = True
        '
        'optIRRF
        '
        Me.optIRRF.AutoSize = True
        Me.optIRRF.Location = New System.Drawing.Point(184, 31)
        Me.optIRRF.Margin = New System.Windows.Forms.Padding(2)
        Me.optIRRF.Name = "optIRRF"
        Me.optIRRF.Size = New System.Drawing.Size(50, 17)
        Me.optIRRF.TabIndex = 1
        Me.optIRRF.Text = "IRRF"
        Me.optIRRF.UseVisualStyleBackColor = True
        '
        'optINSS
        '
        Me.optINSS.AutoSize = True
        Me.optINSS.Checked = True
        Me.optINSS.Location = New System.Drawing.Point(34, 31)
        Me.optINSS.Margin = New System.Windows.Forms.Padding(2)
        Me.optINSS.Name = "optINSS"
        Me.optINSS.Size = New System.Drawing.Size(50, 17)
        Me.optINSS.TabIndex = 0
        Me.optINSS.TabStop = True
        Me.optINSS.Text = "INSS"
        Me.optINSS.UseVisualStyleBackColor = True
        '
        'RelCalculosFolha
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(434, 199)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "RelCalculosFolha"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Totalizadores da Folha"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtMatricula As System.Windows.Forms.TextBox
    Friend WithEvents optMatricula As System.Windows.Forms.RadioButton
    Friend WithEvents optTodosFuncionarios As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optFGTS As System.Windows.Forms.RadioButton
    Friend WithEvents optIRRF As System.Windows.Forms.RadioButton
    Friend WithEvents optINSS As System.Windows.Forms.RadioButton
End Class
