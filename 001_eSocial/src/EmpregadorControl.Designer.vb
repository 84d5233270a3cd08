<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmpregadorControl
    Inherits DropDownControl

    'Control overrides dispose to clean up the component list.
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

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Control Designer
    'It can be modified using the Windows Control Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.panPrincipal = New System.Windows.Forms.Panel()
        Me.btnPesquisar = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.txtPesquisa = New System.Windows.Forms.TextBox()
        Me.lblPesquisa = New System.Windows.Forms.Label()
        Me.lblEmpregadores = New System.Windows.Forms.Label()
        Me.trvEmpregadores = New eSocial.FixedTreeViewWithSearch()
        Me.panPrincipal.SuspendLayout()
        Me.SuspendLayout()
        '
        'panPrincipal
        '
        Me.panPrincipal.Controls.Add(Me.btnPesquisar)
        Me.panPrincipal.Controls.Add(Me.btnOK)
        Me.panPrincipal.Controls.Add(Me.btnCancelar)
        Me.panPrincipal.Controls.Add(Me.txtPesquisa)
        Me.panPrincipal.Controls.Add(Me.lblPesquisa)
        Me.panPrincipal.Controls.Add(Me.lblEmpregadores)
        Me.panPrincipal.Controls.Add(Me.trvEmpregadores)
        Me.panPrincipal.Location = New System.Drawing.Point(12, 28)
        Me.panPrincipal.Margin = New System.Windows.Forms.Padding(2)
        Me.panPrincipal.Name = "panPrincipal"
        Me.panPrincipal.Size = New System.Drawing.Size(612, 303)
        Me.panPrincipal.TabIndex = 0
        '
        'btnPesquisar
        '
        Me.btnPesquisar.Location = New System.Drawing.Point(578, 11)
        Me.btnPesquisar.Name = "btnPesquisar"
        Me.btnPesquisar.Size = New System.Drawing.Size(20, 22)
        Me.btnPesquisar.TabIndex = 6
        Me.btnPesquisar.Text = ">"
        Me.btnPesquisar.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(479, 270)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(58, 21)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancelar
        '
        Me.btnCancelar.Location = New System.Drawing.Point(541, 270)
        Me.btnCancelar.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(58, 21)
        Me.btnCancelar.TabIndex = 5
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'txtPesquisa
        '
        Me.txtPesquisa.Location = New System.Drawing.Point(209, 12)
        Me.txtPesquisa.Name = "txtPesquisa"
        Me.txtPesquisa.Size = New System.Drawing.Size(369, 20)
        Me.txtPesquisa.TabIndex = 1
        '
        'lblPesquisa
        '
        Me.lblPesquisa.AutoSize = True
        Me.lblPesquisa.Location = New System.Drawing.Point(13, 15)
        Me.lblPesquisa.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPesquisa.Name = "lblPesquisa"
        Me.lblPesquisa.Size = New System.Drawing.Size(178, 13)
        Me.lblPesquisa.TabIndex = 0
        Me.lblPesquisa.Text = "Consulte código, nome ou inscrição:"
        '
        'lblEmpregadores
        '
        Me.lblEmpregadores.AutoSize = True
        Me.lblEmpregadores.Location = New System.Drawing.Point(13, 36)
        Me.lblEmpregadores.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblEmpregadores.Name = "lblEmpregadores"
        Me.lblEmpregadores.Size = New System.Drawing.Size(125, 13)
        Me.lblEmpregadores.TabIndex = 2
        Me.lblEmpregadores.Text = "Selecione o empregador:"
        '
        'trvEmpregadores
        '
        Me.trvEmpregadores.CheckBoxes = True
        Me.trvEmpregadores.HideSelection = False
        Me.trvEmpregadores.Location = New System.Drawing.Point(16, 54)
        Me.trvEmpregadores.Margin = New System.Windows.Forms.Padding(2)
        Me.trvEmpregadores.Name = "trvEmpregadores"
        Me.trvEmpregadores.Size = New System.Drawing.Size(583, 210)
        Me.trvEmpregadores.TabIndex = 3
        '
        'EmpregadorControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.panPrincipal)
        Me.Name = "EmpregadorControl"
        Me.Size = New System.Drawing.Size(635, 342)
        Me.panPrincipal.ResumeLayout(False)
        Me.panPrincipal.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents panPrincipal As Panel
    Friend WithEvents trvEmpregadores As FixedTreeViewWithSearch
    Friend WithEvents txtPesquisa As TextBox
    Friend WithEvents lblPesquisa As Label
    Friend WithEvents lblEmpregadores As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancelar As Button
    Friend WithEvents btnPesquisar As Button
End Class
