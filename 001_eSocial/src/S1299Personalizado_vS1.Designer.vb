<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class S1299Personalizado_vS1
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkEvtInfoComplPer = New System.Windows.Forms.CheckBox()
        Me.chkEvtContratAvNP = New System.Windows.Forms.CheckBox()
        Me.chkEvtComProd = New System.Windows.Forms.CheckBox()
        Me.chkDctfWeb = New System.Windows.Forms.CheckBox()
        Me.chkEvtRemun = New System.Windows.Forms.CheckBox()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.chkEvtPgtos = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkEvtPgtos)
        Me.GroupBox1.Controls.Add(Me.chkEvtInfoComplPer)
        Me.GroupBox1.Controls.Add(Me.chkEvtContratAvNP)
        Me.GroupBox1.Controls.Add(Me.chkEvtComProd)
        Me.GroupBox1.Controls.Add(Me.chkDctfWeb)
        Me.GroupBox1.Controls.Add(Me.chkEvtRemun)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(663, 275)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Informações do Fechamento"
        '
        'chkEvtInfoComplPer
        '
        Me.chkEvtInfoComplPer.AutoSize = True
        Me.chkEvtInfoComplPer.Location = New System.Drawing.Point(15, 168)
        Me.chkEvtInfoComplPer.Name = "chkEvtInfoComplPer"
        Me.chkEvtInfoComplPer.Size = New System.Drawing.Size(594, 17)
        Me.chkEvtInfoComplPer.TabIndex = 4
        Me.chkEvtInfoComplPer.Text = "Possui informações complementares sobre a desoneração de folha de pagamentos ou a" &
    "tividade concomitante? (S-1280)"
        Me.chkEvtInfoComplPer.UseVisualStyleBackColor = True
        '
        'chkEvtContratAvNP
        '
        Me.chkEvtContratAvNP.AutoSize = True
        Me.chkEvtContratAvNP.Location = New System.Drawing.Point(15, 134)
        Me.chkEvtContratAvNP.Name = "chkEvtContratAvNP"
        Me.chkEvtContratAvNP.Size = New System.Drawing.Size(489, 17)
        Me.chkEvtContratAvNP.TabIndex = 3
        Me.chkEvtContratAvNP.Text = "Contratou, por intermédio de sindicato, serviços de trabalhadores avulsos não por" &
    "tuários? (S-1270)"
        Me.chkEvtContratAvNP.UseVisualStyleBackColor = True
        '
        'chkEvtComProd
        '
        Me.chkEvtComProd.AutoSize = True
        Me.chkEvtComProd.Location = New System.Drawing.Point(15, 100)
        Me.chkEvtComProd.Name = "chkEvtComProd"
        Me.chkEvtComProd.Size = New System.Drawing.Size(323, 17)
        Me.chkEvtComProd.TabIndex = 2
        Me.chkEvtComProd.Text = "Possui informações de comercialização de produção? (S-1260)"
        Me.chkEvtComProd.UseVisualStyleBackColor = True
        '
        'chkDctfWeb
        '
        Me.chkDctfWeb.AutoSize = True
        Me.chkDctfWeb.Location = New System.Drawing.Point(15, 225)
        Me.chkDctfWeb.Name = "chkDctfWeb"
        Me.chkDctfWeb.Size = New System.Drawing.Size(265, 17)
        Me.chkDctfWeb.TabIndex = 5
        Me.chkDctfWeb.Text = "Solicitação de transmissão imediata da DCTFWeb."
        Me.chkDctfWeb.UseVisualStyleBackColor = True
        '
        'chkEvtRemun
        '
        Me.chkEvtRemun.AutoSize = True
        Me.chkEvtRemun.Location = New System.Drawing.Point(15, 32)
        Me.chkEvtRemun.Name = "chkEvtRemun"
        Me.chkEvtRemun.Size = New System.Drawing.Size(562, 17)
        Me.chkEvtRemun.TabIndex = 0
        Me.chkEvtRemun.Text = "Possui informações relativas a remuneração de trabalhadores no período de apuraçã" &
    "o? (S-1200, S-2299, S-2399)"
        Me.chkEvtRemun.UseVisualStyleBackColor = True
        '
        'btnCancelar
        '
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Location = New System.Drawing.Point(596, 292)
        Me.btnCancelar.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(79, 23)
        Me.btnCancelar.TabIndex = 2
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(510, 292)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(79, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'chkEvtPgtos
        '
        Me.chkEvtPgtos.AutoSize = True
        Me.chkEvtPgtos.Location = New System.Drawing.Point(15, 66)
        Me.chkEvtPgtos.Name = "chkEvtPgtos"
        Me.chkEvtPgtos.Size = New System.Drawing.Size(486, 17)
        Me.chkEvtPgtos.TabIndex = 1
        Me.chkEvtPgtos.Text = "Possui informações de pagamento de rendimentos do trabalho no período de apuração" &
    "? (S-1210)"
        Me.chkEvtPgtos.UseVisualStyleBackColor = True
        '
        'S1299Personalizado_vS1
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(687, 324)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "S1299Personalizado_vS1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "S-1299 - Fechamento dos Eventos Periódicos"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents chkEvtComProd As CheckBox
    Friend WithEvents chkDctfWeb As CheckBox
    Friend WithEvents chkEvtRemun As CheckBox
    Friend WithEvents chkEvtContratAvNP As CheckBox
    Friend WithEvents btnCancelar As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents chkEvtInfoComplPer As CheckBox
    Friend WithEvents chkEvtPgtos As System.Windows.Forms.CheckBox
End Class
