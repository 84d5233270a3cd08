Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResgatarRecibo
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
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.fraOpcoes = New System.Windows.Forms.GroupBox()
        Me.chk1210 = New System.Windows.Forms.CheckBox()
        Me.chk1200 = New System.Windows.Forms.CheckBox()
        Me.lblEventos = New System.Windows.Forms.Label()
        Me.txtPasta = New System.Windows.Forms.TextBox()
        Me.lblPasta = New System.Windows.Forms.Label()
        Me.txtEmpregador = New System.Windows.Forms.TextBox()
        Me.lblEmpregador = New System.Windows.Forms.Label()
        Me.fraOpcoes.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancelar
        '
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Location = New System.Drawing.Point(382, 142)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelar.TabIndex = 2
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(300, 142)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'fraOpcoes
        '
        Me.fraOpcoes.Controls.Add(Me.chk1210)
        Me.fraOpcoes.Controls.Add(Me.chk1200)
        Me.fraOpcoes.Controls.Add(Me.lblEventos)
        Me.fraOpcoes.Controls.Add(Me.txtPasta)
        Me.fraOpcoes.Controls.Add(Me.lblPasta)
        Me.fraOpcoes.Controls.Add(Me.txtEmpregador)
        Me.fraOpcoes.Controls.Add(Me.lblEmpregador)
        Me.fraOpcoes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraOpcoes.Location = New System.Drawing.Point(9, 10)
        Me.fraOpcoes.Name = "fraOpcoes"
        Me.fraOpcoes.Size = New System.Drawing.Size(448, 126)
        Me.fraOpcoes.TabIndex = 0
        Me.fraOpcoes.TabStop = False
        Me.fraOpcoes.Text = "Opções"
        '
        'chk1210
        '
        Me.chk1210.AutoSize = True
        Me.chk1210.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk1210.Location = New System.Drawing.Point(181, 96)
        Me.chk1210.Name = "chk1210"
        Me.chk1210.Size = New System.Drawing.Size(60, 17)
        Me.chk1210.TabIndex = 6
        Me.chk1210.Text = "S-1210"
        Me.chk1210.UseVisualStyleBackColor = True
        '
        'chk1200
        '
        Me.chk1200.AutoSize = True
        Me.chk1200.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk1200.Location = New System.Drawing.Point(84, 96)
        Me.chk1200.Name = "chk1200"
        Me.chk1200.Size = New System.Drawing.Size(60, 17)
        Me.chk1200.TabIndex = 5
        Me.chk1200.Text = "S-1200"
        Me.chk1200.UseVisualStyleBackColor = True
        '
        'lblEventos
        '
        Me.lblEventos.AutoSize = True
        Me.lblEventos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEventos.Location = New System.Drawing.Point(12, 96)
        Me.lblEventos.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblEventos.Name = "lblEventos"
        Me.lblEventos.Size = New System.Drawing.Size(49, 13)
        Me.lblEventos.TabIndex = 4
        Me.lblEventos.Text = "Eventos:"
        '
        'txtPasta
        '
        Me.txtPasta.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPasta.Location = New System.Drawing.Point(84, 61)
        Me.txtPasta.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPasta.Name = "txtPasta"
        Me.txtPasta.Size = New System.Drawing.Size(352, 20)
        Me.txtPasta.TabIndex = 3
        '
        'lblPasta
        '
        Me.lblPasta.AutoSize = True
        Me.lblPasta.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPasta.Location = New System.Drawing.Point(12, 64)
        Me.lblPasta.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPasta.Name = "lblPasta"
        Me.lblPasta.Size = New System.Drawing.Size(37, 13)
        Me.lblPasta.TabIndex = 2
        Me.lblPasta.Text = "Pasta:"
        '
        'txtEmpregador
        '
        Me.txtEmpregador.Enabled = False
        Me.txtEmpregador.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmpregador.Location = New System.Drawing.Point(84, 29)
        Me.txtEmpregador.Margin = New System.Windows.Forms.Padding(2)
        Me.txtEmpregador.Name = "txtEmpregador"
        Me.txtEmpregador.Size = New System.Drawing.Size(352, 20)
        Me.txtEmpregador.TabIndex = 1
        '
        'lblEmpregador
        '
        Me.lblEmpregador.AutoSize = True
        Me.lblEmpregador.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmpregador.Location = New System.Drawing.Point(12, 32)
        Me.lblEmpregador.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblEmpregador.Name = "lblEmpregador"
        Me.lblEmpregador.Size = New System.Drawing.Size(67, 13)
        Me.lblEmpregador.TabIndex = 0
        Me.lblEmpregador.Text = "Empregador:"
        '
        'ResgatarRecibo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(466, 172)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.fraOpcoes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ResgatarRecibo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Ferramenta: Resgatar número de recibo"
        Me.fraOpcoes.ResumeLayout(False)
        Me.fraOpcoes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancelar As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents fraOpcoes As GroupBox
    Friend WithEvents lblPasta As Label
    Friend WithEvents txtEmpregador As TextBox
    Friend WithEvents lblEmpregador As Label
    Friend WithEvents txtPasta As TextBox
    Friend WithEvents chk1210 As CheckBox
    Friend WithEvents chk1200 As CheckBox
    Friend WithEvents lblEventos As Label
End Class
