<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelecaoControl
    Inherits eSocial.DropDownControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.panPrincipal = New System.Windows.Forms.Panel
        Me.txtMatricula = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancelar = New System.Windows.Forms.Button
        Me.optApenasUm = New System.Windows.Forms.RadioButton
        Me.optNovos = New System.Windows.Forms.RadioButton
        Me.optCadini = New System.Windows.Forms.RadioButton
        Me.optTodos = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.panPrincipal.SuspendLayout()
        Me.SuspendLayout()
        '
        'panPrincipal
        '
        Me.panPrincipal.Controls.Add(Me.txtMatricula)
        Me.panPrincipal.Controls.Add(Me.Label2)
        Me.panPrincipal.Controls.Add(Me.btnOK)
        Me.panPrincipal.Controls.Add(Me.btnCancelar)
        Me.panPrincipal.Controls.Add(Me.optApenasUm)
        Me.panPrincipal.Controls.Add(Me.optNovos)
        Me.panPrincipal.Controls.Add(Me.optCadini)
        Me.panPrincipal.Controls.Add(Me.optTodos)
        Me.panPrincipal.Controls.Add(Me.Label1)
        Me.panPrincipal.Location = New System.Drawing.Point(16, 34)
        Me.panPrincipal.Name = "panPrincipal"
        Me.panPrincipal.Size = New System.Drawing.Size(637, 214)
        Me.panPrincipal.TabIndex = 0
        '
        'txtMatricula
        '
        Me.txtMatricula.Location = New System.Drawing.Point(130, 149)
        Me.txtMatricula.MaxLength = 6
        Me.txtMatricula.Name = "txtMatricula"
        Me.txtMatricula.Size = New System.Drawing.Size(100, 22)
        Me.txtMatricula.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(55, 152)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 17)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Matrícula:"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(467, 177)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(77, 25)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancelar
        '
        Me.btnCancelar.Location = New System.Drawing.Point(550, 177)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(77, 25)
        Me.btnCancelar.TabIndex = 8
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'optApenasUm
        '
        Me.optApenasUm.AutoSize = True
        Me.optApenasUm.Location = New System.Drawing.Point(37, 117)
        Me.optApenasUm.Name = "optApenasUm"
        Me.optApenasUm.Size = New System.Drawing.Size(178, 21)
        Me.optApenasUm.TabIndex = 4
        Me.optApenasUm.TabStop = True
        Me.optApenasUm.Text = "Apenas um funcionário:"
        Me.optApenasUm.UseVisualStyleBackColor = True
        '
        'optNovos
        '
        Me.optNovos.AutoSize = True
        Me.optNovos.Location = New System.Drawing.Point(37, 90)
        Me.optNovos.Name = "optNovos"
        Me.optNovos.Size = New System.Drawing.Size(548, 21)
        Me.optNovos.TabIndex = 3
        Me.optNovos.TabStop = True
        Me.optNovos.Text = "Novas admissões -> Admitidos depois da obrigatoriedade do eSocial (01/03/2018)"
        Me.optNovos.UseVisualStyleBackColor = True
        '
        'optCadini
        '
        Me.optCadini.AutoSize = True
        Me.optCadini.Location = New System.Drawing.Point(37, 63)
        Me.optCadini.Name = "optCadini"
        Me.optCadini.Size = New System.Drawing.Size(565, 21)
        Me.optCadini.TabIndex = 2
        Me.optCadini.TabStop = True
        Me.optCadini.Text = "Cadastramento inicial -> Admitidos antes da obrigatoriedade do eSocial (01/03/201" & _
            "8)"
        Me.optCadini.UseVisualStyleBackColor = True
        '
        'optTodos
        '
        Me.optTodos.AutoSize = True
        Me.optTodos.Location = New System.Drawing.Point(37, 36)
        Me.optTodos.Name = "optTodos"
        Me.optTodos.Size = New System.Drawing.Size(69, 21)
        Me.optTodos.TabIndex = 1
        Me.optTodos.TabStop = True
        Me.optTodos.Text = "Todos"
        Me.optTodos.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(364, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Escolha quais funcionários serão verificados para envio:"
        '
        'SelecaoControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.panPrincipal)
        Me.Name = "SelecaoControl"
        Me.Size = New System.Drawing.Size(672, 264)
        Me.panPrincipal.ResumeLayout(False)
        Me.panPrincipal.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panPrincipal As System.Windows.Forms.Panel
    Friend WithEvents txtMatricula As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents optApenasUm As System.Windows.Forms.RadioButton
    Friend WithEvents optNovos As System.Windows.Forms.RadioButton
    Friend WithEvents optCadini As System.Windows.Forms.RadioButton
    Friend WithEvents optTodos As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
