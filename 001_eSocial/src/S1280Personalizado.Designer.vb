<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class S1280Personalizado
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
        Me.grpDesoneracao = New System.Windows.Forms.GroupBox()
        Me.txtPercRedContrib = New System.Windows.Forms.TextBox()
        Me.txtReceitaTotal = New System.Windows.Forms.TextBox()
        Me.txtReceitaDesonerada = New System.Windows.Forms.TextBox()
        Me.txtReceitaNaoDesonerada = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblReceitaTotal = New System.Windows.Forms.Label()
        Me.lblReceitaDesonerada = New System.Windows.Forms.Label()
        Me.lblReceitaNaoDesonerada = New System.Windows.Forms.Label()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.grpSimples = New System.Windows.Forms.GroupBox()
        Me.grpSimples13 = New System.Windows.Forms.GroupBox()
        Me.txt13Coeficiente = New System.Windows.Forms.TextBox()
        Me.txt13ReceitaTotal = New System.Windows.Forms.TextBox()
        Me.txt13Anexo1 = New System.Windows.Forms.TextBox()
        Me.txt13Anexo4 = New System.Windows.Forms.TextBox()
        Me.lbl13Coeficiente = New System.Windows.Forms.Label()
        Me.lbl13ReceitaTotal = New System.Windows.Forms.Label()
        Me.lbl13Anexo1 = New System.Windows.Forms.Label()
        Me.lbl13Anexo4 = New System.Windows.Forms.Label()
        Me.grpSimplesMes = New System.Windows.Forms.GroupBox()
        Me.txtMesCoeficiente = New System.Windows.Forms.TextBox()
        Me.txtMesReceitaTotal = New System.Windows.Forms.TextBox()
        Me.txtMesAnexo1 = New System.Windows.Forms.TextBox()
        Me.txtMesAnexo4 = New System.Windows.Forms.TextBox()
        Me.lblMesCoeficiente = New System.Windows.Forms.Label()
        Me.lblMesReceitaTotal = New System.Windows.Forms.Label()
        Me.lblMesAnexo1 = New System.Windows.Forms.Label()
        Me.lblMesAnexo4 = New System.Windows.Forms.Label()
        Me.grpDesoneracao.SuspendLayout()
        Me.grpSimples.SuspendLayout()
        Me.grpSimples13.SuspendLayout()
        Me.grpSimplesMes.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDesoneracao
        '
        Me.grpDesoneracao.Controls.Add(Me.txtPercRedContrib)
        Me.grpDesoneracao.Controls.Add(Me.txtReceitaTotal)
        Me.grpDesoneracao.Controls.Add(Me.txtReceitaDesonerada)
        Me.grpDesoneracao.Controls.Add(Me.txtReceitaNaoDesonerada)
        Me.grpDesoneracao.Controls.Add(Me.Label4)
        Me.grpDesoneracao.Controls.Add(Me.lblReceitaTotal)
        Me.grpDesoneracao.Controls.Add(Me.lblReceitaDesonerada)
        Me.grpDesoneracao.Controls.Add(Me.lblReceitaNaoDesonerada)
        Me.grpDesoneracao.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDesoneracao.Location = New System.Drawing.Point(12, 12)
        Me.grpDesoneracao.Name = "grpDesoneracao"
        Me.grpDesoneracao.Size = New System.Drawing.Size(544, 126)
        Me.grpDesoneracao.TabIndex = 0
        Me.grpDesoneracao.TabStop = False
        Me.grpDesoneracao.Text = "Lei nº 12.546/2011 (desoneração da folha de pagamento)"
        '
        'txtPercRedContrib
        '
        Me.txtPercRedContrib.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtPercRedContrib.Enabled = False
        Me.txtPercRedContrib.Location = New System.Drawing.Point(308, 91)
        Me.txtPercRedContrib.Name = "txtPercRedContrib"
        Me.txtPercRedContrib.Size = New System.Drawing.Size(140, 20)
        Me.txtPercRedContrib.TabIndex = 7
        Me.txtPercRedContrib.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtReceitaTotal
        '
        Me.txtReceitaTotal.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtReceitaTotal.Enabled = False
        Me.txtReceitaTotal.Location = New System.Drawing.Point(308, 69)
        Me.txtReceitaTotal.Name = "txtReceitaTotal"
        Me.txtReceitaTotal.Size = New System.Drawing.Size(140, 20)
        Me.txtReceitaTotal.TabIndex = 5
        Me.txtReceitaTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtReceitaDesonerada
        '
        Me.txtReceitaDesonerada.Location = New System.Drawing.Point(308, 47)
        Me.txtReceitaDesonerada.Name = "txtReceitaDesonerada"
        Me.txtReceitaDesonerada.Size = New System.Drawing.Size(140, 20)
        Me.txtReceitaDesonerada.TabIndex = 3
        Me.txtReceitaDesonerada.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtReceitaNaoDesonerada
        '
        Me.txtReceitaNaoDesonerada.Location = New System.Drawing.Point(308, 25)
        Me.txtReceitaNaoDesonerada.Name = "txtReceitaNaoDesonerada"
        Me.txtReceitaNaoDesonerada.Size = New System.Drawing.Size(140, 20)
        Me.txtReceitaNaoDesonerada.TabIndex = 1
        Me.txtReceitaNaoDesonerada.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 94)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(216, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Percentual de redução da alíquota patronal:"
        '
        'lblReceitaTotal
        '
        Me.lblReceitaTotal.AutoSize = True
        Me.lblReceitaTotal.Location = New System.Drawing.Point(15, 72)
        Me.lblReceitaTotal.Name = "lblReceitaTotal"
        Me.lblReceitaTotal.Size = New System.Drawing.Size(134, 13)
        Me.lblReceitaTotal.TabIndex = 4
        Me.lblReceitaTotal.Text = "Valor da receita bruta total:"
        '
        'lblReceitaDesonerada
        '
        Me.lblReceitaDesonerada.AutoSize = True
        Me.lblReceitaDesonerada.Location = New System.Drawing.Point(15, 50)
        Me.lblReceitaDesonerada.Name = "lblReceitaDesonerada"
        Me.lblReceitaDesonerada.Size = New System.Drawing.Size(246, 13)
        Me.lblReceitaDesonerada.TabIndex = 2
        Me.lblReceitaDesonerada.Text = "Valor da receita bruta das atividades desoneradas:"
        '
        'lblReceitaNaoDesonerada
        '
        Me.lblReceitaNaoDesonerada.AutoSize = True
        Me.lblReceitaNaoDesonerada.Location = New System.Drawing.Point(15, 28)
        Me.lblReceitaNaoDesonerada.Name = "lblReceitaNaoDesonerada"
        Me.lblReceitaNaoDesonerada.Size = New System.Drawing.Size(267, 13)
        Me.lblReceitaNaoDesonerada.TabIndex = 0
        Me.lblReceitaNaoDesonerada.Text = "Valor da receita bruta das atividades não desoneradas:"
        '
        'btnCancelar
        '
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Location = New System.Drawing.Point(477, 464)
        Me.btnCancelar.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(79, 23)
        Me.btnCancelar.TabIndex = 3
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(391, 464)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(79, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'grpSimples
        '
        Me.grpSimples.Controls.Add(Me.grpSimples13)
        Me.grpSimples.Controls.Add(Me.grpSimplesMes)
        Me.grpSimples.Location = New System.Drawing.Point(12, 156)
        Me.grpSimples.Name = "grpSimples"
        Me.grpSimples.Size = New System.Drawing.Size(544, 299)
        Me.grpSimples.TabIndex = 1
        Me.grpSimples.TabStop = False
        Me.grpSimples.Text = "Lei Complementar nº 123/2006 (Simples Nacional com atividades concomitantes)"
        '
        'grpSimples13
        '
        Me.grpSimples13.Controls.Add(Me.txt13Coeficiente)
        Me.grpSimples13.Controls.Add(Me.txt13ReceitaTotal)
        Me.grpSimples13.Controls.Add(Me.txt13Anexo1)
        Me.grpSimples13.Controls.Add(Me.txt13Anexo4)
        Me.grpSimples13.Controls.Add(Me.lbl13Coeficiente)
        Me.grpSimples13.Controls.Add(Me.lbl13ReceitaTotal)
        Me.grpSimples13.Controls.Add(Me.lbl13Anexo1)
        Me.grpSimples13.Controls.Add(Me.lbl13Anexo4)
        Me.grpSimples13.Location = New System.Drawing.Point(18, 164)
        Me.grpSimples13.Name = "grpSimples13"
        Me.grpSimples13.Size = New System.Drawing.Size(507, 117)
        Me.grpSimples13.TabIndex = 1
        Me.grpSimples13.TabStop = False
        Me.grpSimples13.Text = "Fator utilizado no 13º salário"
        '
        'txt13Coeficiente
        '
        Me.txt13Coeficiente.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt13Coeficiente.Enabled = False
        Me.txt13Coeficiente.Location = New System.Drawing.Point(344, 85)
        Me.txt13Coeficiente.Name = "txt13Coeficiente"
        Me.txt13Coeficiente.Size = New System.Drawing.Size(140, 20)
        Me.txt13Coeficiente.TabIndex = 7
        Me.txt13Coeficiente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt13ReceitaTotal
        '
        Me.txt13ReceitaTotal.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt13ReceitaTotal.Enabled = False
        Me.txt13ReceitaTotal.Location = New System.Drawing.Point(344, 63)
        Me.txt13ReceitaTotal.Name = "txt13ReceitaTotal"
        Me.txt13ReceitaTotal.Size = New System.Drawing.Size(140, 20)
        Me.txt13ReceitaTotal.TabIndex = 5
        Me.txt13ReceitaTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt13Anexo1
        '
        Me.txt13Anexo1.Location = New System.Drawing.Point(344, 41)
        Me.txt13Anexo1.Name = "txt13Anexo1"
        Me.txt13Anexo1.Size = New System.Drawing.Size(140, 20)
        Me.txt13Anexo1.TabIndex = 3
        Me.txt13Anexo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txt13Anexo4
        '
        Me.txt13Anexo4.Location = New System.Drawing.Point(344, 19)
        Me.txt13Anexo4.Name = "txt13Anexo4"
        Me.txt13Anexo4.Size = New System.Drawing.Size(140, 20)
        Me.txt13Anexo4.TabIndex = 1
        Me.txt13Anexo4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl13Coeficiente
        '
        Me.lbl13Coeficiente.AutoSize = True
        Me.lbl13Coeficiente.Location = New System.Drawing.Point(12, 88)
        Me.lbl13Coeficiente.Name = "lbl13Coeficiente"
        Me.lbl13Coeficiente.Size = New System.Drawing.Size(109, 13)
        Me.lbl13Coeficiente.TabIndex = 6
        Me.lbl13Coeficiente.Text = "Coeficiente de ajuste:"
        '
        'lbl13ReceitaTotal
        '
        Me.lbl13ReceitaTotal.AutoSize = True
        Me.lbl13ReceitaTotal.Location = New System.Drawing.Point(12, 66)
        Me.lbl13ReceitaTotal.Name = "lbl13ReceitaTotal"
        Me.lbl13ReceitaTotal.Size = New System.Drawing.Size(163, 13)
        Me.lbl13ReceitaTotal.TabIndex = 4
        Me.lbl13ReceitaTotal.Text = "Valor da receita bruta total anual:"
        '
        'lbl13Anexo1
        '
        Me.lbl13Anexo1.AutoSize = True
        Me.lbl13Anexo1.Location = New System.Drawing.Point(12, 44)
        Me.lbl13Anexo1.Name = "lbl13Anexo1"
        Me.lbl13Anexo1.Size = New System.Drawing.Size(315, 13)
        Me.lbl13Anexo1.TabIndex = 2
        Me.lbl13Anexo1.Text = "Valor da receita bruta anual das atividades dos Anexos I a III e V:"
        '
        'lbl13Anexo4
        '
        Me.lbl13Anexo4.AutoSize = True
        Me.lbl13Anexo4.Location = New System.Drawing.Point(12, 22)
        Me.lbl13Anexo4.Name = "lbl13Anexo4"
        Me.lbl13Anexo4.Size = New System.Drawing.Size(269, 13)
        Me.lbl13Anexo4.TabIndex = 0
        Me.lbl13Anexo4.Text = "Valor da receita bruta anual das atividades do Anexo IV"
        '
        'grpSimplesMes
        '
        Me.grpSimplesMes.Controls.Add(Me.txtMesCoeficiente)
        Me.grpSimplesMes.Controls.Add(Me.txtMesReceitaTotal)
        Me.grpSimplesMes.Controls.Add(Me.txtMesAnexo1)
        Me.grpSimplesMes.Controls.Add(Me.txtMesAnexo4)
        Me.grpSimplesMes.Controls.Add(Me.lblMesCoeficiente)
        Me.grpSimplesMes.Controls.Add(Me.lblMesReceitaTotal)
        Me.grpSimplesMes.Controls.Add(Me.lblMesAnexo1)
        Me.grpSimplesMes.Controls.Add(Me.lblMesAnexo4)
        Me.grpSimplesMes.Location = New System.Drawing.Point(18, 28)
        Me.grpSimplesMes.Name = "grpSimplesMes"
        Me.grpSimplesMes.Size = New System.Drawing.Size(507, 117)
        Me.grpSimplesMes.TabIndex = 0
        Me.grpSimplesMes.TabStop = False
        Me.grpSimplesMes.Text = "Fator utilizado no mês"
        '
        'txtMesCoeficiente
        '
        Me.txtMesCoeficiente.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtMesCoeficiente.Enabled = False
        Me.txtMesCoeficiente.Location = New System.Drawing.Point(319, 85)
        Me.txtMesCoeficiente.Name = "txtMesCoeficiente"
        Me.txtMesCoeficiente.Size = New System.Drawing.Size(140, 20)
        Me.txtMesCoeficiente.TabIndex = 7
        Me.txtMesCoeficiente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMesReceitaTotal
        '
        Me.txtMesReceitaTotal.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtMesReceitaTotal.Enabled = False
        Me.txtMesReceitaTotal.Location = New System.Drawing.Point(319, 63)
        Me.txtMesReceitaTotal.Name = "txtMesReceitaTotal"
        Me.txtMesReceitaTotal.Size = New System.Drawing.Size(140, 20)
        Me.txtMesReceitaTotal.TabIndex = 5
        Me.txtMesReceitaTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMesAnexo1
        '
        Me.txtMesAnexo1.Location = New System.Drawing.Point(319, 41)
        Me.txtMesAnexo1.Name = "txtMesAnexo1"
        Me.txtMesAnexo1.Size = New System.Drawing.Size(140, 20)
        Me.txtMesAnexo1.TabIndex = 3
        Me.txtMesAnexo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMesAnexo4
        '
        Me.txtMesAnexo4.Location = New System.Drawing.Point(319, 19)
        Me.txtMesAnexo4.Name = "txtMesAnexo4"
        Me.txtMesAnexo4.Size = New System.Drawing.Size(140, 20)
        Me.txtMesAnexo4.TabIndex = 1
        Me.txtMesAnexo4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMesCoeficiente
        '
        Me.lblMesCoeficiente.AutoSize = True
        Me.lblMesCoeficiente.Location = New System.Drawing.Point(12, 88)
        Me.lblMesCoeficiente.Name = "lblMesCoeficiente"
        Me.lblMesCoeficiente.Size = New System.Drawing.Size(109, 13)
        Me.lblMesCoeficiente.TabIndex = 6
        Me.lblMesCoeficiente.Text = "Coeficiente de ajuste:"
        '
        'lblMesReceitaTotal
        '
        Me.lblMesReceitaTotal.AutoSize = True
        Me.lblMesReceitaTotal.Location = New System.Drawing.Point(12, 66)
        Me.lblMesReceitaTotal.Name = "lblMesReceitaTotal"
        Me.lblMesReceitaTotal.Size = New System.Drawing.Size(134, 13)
        Me.lblMesReceitaTotal.TabIndex = 4
        Me.lblMesReceitaTotal.Text = "Valor da receita bruta total:"
        '
        'lblMesAnexo1
        '
        Me.lblMesAnexo1.AutoSize = True
        Me.lblMesAnexo1.Location = New System.Drawing.Point(12, 44)
        Me.lblMesAnexo1.Name = "lblMesAnexo1"
        Me.lblMesAnexo1.Size = New System.Drawing.Size(286, 13)
        Me.lblMesAnexo1.TabIndex = 2
        Me.lblMesAnexo1.Text = "Valor da receita bruta das atividades dos Anexos I a III e V:"
        '
        'lblMesAnexo4
        '
        Me.lblMesAnexo4.AutoSize = True
        Me.lblMesAnexo4.Location = New System.Drawing.Point(12, 22)
        Me.lblMesAnexo4.Name = "lblMesAnexo4"
        Me.lblMesAnexo4.Size = New System.Drawing.Size(243, 13)
        Me.lblMesAnexo4.TabIndex = 0
        Me.lblMesAnexo4.Text = "Valor da receita bruta das atividades do Anexo IV:"
        '
        'S1280Personalizado
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(568, 498)
        Me.Controls.Add(Me.grpSimples)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.grpDesoneracao)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "S1280Personalizado"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "S-1280 - Informações Complementares aos Eventos Periódicos"
        Me.grpDesoneracao.ResumeLayout(False)
        Me.grpDesoneracao.PerformLayout()
        Me.grpSimples.ResumeLayout(False)
        Me.grpSimples13.ResumeLayout(False)
        Me.grpSimples13.PerformLayout()
        Me.grpSimplesMes.ResumeLayout(False)
        Me.grpSimplesMes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grpDesoneracao As GroupBox
    Friend WithEvents btnCancelar As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents txtPercRedContrib As TextBox
    Friend WithEvents txtReceitaTotal As TextBox
    Friend WithEvents txtReceitaDesonerada As TextBox
    Friend WithEvents txtReceitaNaoDesonerada As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents lblReceitaTotal As Label
    Friend WithEvents lblReceitaDesonerada As Label
    Friend WithEvents lblReceitaNaoDesonerada As Label
    Friend WithEvents grpSimples As GroupBox
    Friend WithEvents grpSimples13 As GroupBox
    Friend WithEvents txt13Coeficiente As TextBox
    Friend WithEvents txt13ReceitaTotal As TextBox
    Friend WithEvents txt13Anexo1 As TextBox
    Friend WithEvents txt13Anexo4 As TextBox
    Friend WithEvents lbl13Coeficiente As Label
    Friend WithEvents lbl13ReceitaTotal As Label
    Friend WithEvents lbl13Anexo1 As Label
    Friend WithEvents lbl13Anexo4 As Label
    Friend WithEvents grpSimplesMes As GroupBox
    Friend WithEvents txtMesCoeficiente As TextBox
    Friend WithEvents txtMesReceitaTotal As TextBox
    Friend WithEvents txtMesAnexo1 As TextBox
    Friend WithEvents txtMesAnexo4 As TextBox
    Friend WithEvents lblMesCoeficiente As Label
    Friend WithEvents lblMesReceitaTotal As Label
    Friend WithEvents lblMesAnexo1 As Label
    Friend WithEvents lblMesAnexo4 As Label
End Class
