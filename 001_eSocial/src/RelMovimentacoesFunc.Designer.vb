<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RelMovimentacoesFunc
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
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.fraOpcoes = New System.Windows.Forms.GroupBox()
        Me.txtCompetencia = New System.Windows.Forms.TextBox()
        Me.lblCompetencia = New System.Windows.Forms.Label()
        Me.fraOpcoes.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancelar
        '
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Location = New System.Drawing.Point(382, 82)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelar.TabIndex = 2
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(300, 82)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'fraOpcoes
        '
        Me.fraOpcoes.Controls.Add(Me.txtCompetencia)
        Me.fraOpcoes.Controls.Add(Me.lblCompetencia)
        Me.fraOpcoes.Location = New System.Drawing.Point(9, 10)
        Me.fraOpcoes.Name = "fraOpcoes"
        Me.fraOpcoes.Size = New System.Drawing.Size(448, 66)
        Me.fraOpcoes.TabIndex = 0
        Me.fraOpcoes.TabStop = False
        Me.fraOpcoes.Text = "Opções"
        '
        'txtCompetencia
        '
        Me.txtCompetencia.Location = New System.Drawing.Point(84, 29)
        Me.txtCompetencia.Name = "txtCompetencia"
        Me.txtCompetencia.ReadOnly = True
        Me.txtCompetencia.Size = New System.Drawing.Size(70, 20)
        Me.txtCompetencia.TabIndex = 1
        '
        'lblCompetencia
        '
        Me.lblCompetencia.AutoSize = True
        Me.lblCompetencia.Location = New System.Drawing.Point(12, 32)
        Me.lblCompetencia.Name = "lblCompetencia"
        Me.lblCompetencia.Size = New System.Drawing.Size(72, 13)
        Me.lblCompetencia.TabIndex = 0
        Me.lblCompetencia.Text = "Competência:"
        '
        'RelMovimentacoesFunc
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(466, 114)
        Me.Controls.Add(Me.fraOpcoes)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RelMovimentacoesFunc"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Movimentações de funcionários"
        Me.fraOpcoes.ResumeLayout(False)
        Me.fraOpcoes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents fraOpcoes As System.Windows.Forms.GroupBox
    Friend WithEvents txtCompetencia As System.Windows.Forms.TextBox
    Friend WithEvents lblCompetencia As System.Windows.Forms.Label
End Class
