''' <summary>
''' Shows a modal form that collects revenue figures and contribution-reduction coefficients, then
''' returns them to the caller through ByRef parameters. ExibirDialogo pre-fills the two revenue
''' boxes, enables the requested groups and blocks until the form closes. While it is open, any edit
''' to a paired input recomputes that pair's total and the first value's percentage share through
''' CalcularMostrar, and leaving a box reformats its number.
''' </summary>
Public Class S1280Personalizado
    Public Function ExibirDialogo(
    ByVal grupoDesoneracaoObrigatorio As Boolean,
    ByVal grupoSimplesObrigatorio As Boolean,
     ByRef receitaNaoDesonerada As Decimal,
     ByRef receitaDesonerada As Decimal,
     ByRef percRedContrib As Decimal,
     ByRef fatorMes As Decimal,
     ByRef fator13 As Decimal) _
     As Boolean

        grpDesoneracao.Enabled = grupoDesoneracaoObrigatorio
        grpSimples.Enabled = grupoSimplesObrigatorio

        txtReceitaNaoDesonerada.Text = receitaNaoDesonerada.ToString("###,###,##0.00")
        txtReceitaDesonerada.Text = receitaDesonerada.ToString("###,###,##0.00")
        Dim result = ShowDialog(MainForm)
        If result = Windows.Forms.DialogResult.OK Then
            ' Outputs are written only on OK; on cancel the caller's variables keep their incoming
            ' values.
            receitaNaoDesonerada = CDec(GetVal(txtReceitaNaoDesonerada.Text))
            receitaDesonerada = CDec(GetVal(txtReceitaDesonerada.Text))
            ' The percentage and coefficients are read back from the computed boxes, so they carry
            ' the two-decimal rounding of the display format.
            percRedContrib = CDec(GetVal(txtPercRedContrib.Text))
            fatorMes = CDec(GetVal(txtMesCoeficiente.Text))
            fator13 = CDec(GetVal(txt13Coeficiente.Text))
        End If

        Return result = Windows.Forms.DialogResult.OK
    End Function

    Private Sub txtValor_Leave(sender As Object, e As EventArgs) Handles txtReceitaNaoDesonerada.Leave, txtReceitaDesonerada.Leave, txtMesAnexo1.Leave, txtMesAnexo4.Leave, txt13Anexo4.Leave, txt13Anexo1.Leave
        Dim objTxt As TextBox = sender
        ' Rewriting Text here can raise TextChanged again, which refreshes the pair's total and
        ' percentage.
        objTxt.Text = GetVal(objTxt.Text).ToString("###,###,##0.00")
    End Sub

    Private Sub txtReceitaDesoneracao_TextChanged(sender As Object, e As EventArgs) Handles txtReceitaDesonerada.TextChanged, txtReceitaNaoDesonerada.TextChanged
        CalcularMostrar(txtReceitaNaoDesonerada, txtReceitaDesonerada, txtReceitaTotal, txtPercRedContrib)
    End Sub

    Private Sub txtSimplesMes_TextChanged(sender As Object, e As EventArgs) Handles txtMesAnexo1.TextChanged, txtMesAnexo4.TextChanged
        CalcularMostrar(txtMesAnexo4, txtMesAnexo1, txtMesReceitaTotal, txtMesCoeficiente)
    End Sub

    Private Sub txtSimples13_TextChanged(sender As Object, e As EventArgs) Handles txt13Anexo4.TextChanged, txt13Anexo1.TextChanged
        CalcularMostrar(txt13Anexo4, txt13Anexo1, txt13ReceitaTotal, txt13Coeficiente)
    End Sub

    Private Sub CalcularMostrar(ByVal Valor1TextBox As TextBox, ByVal Valor2TextBox As TextBox, ByVal TotalTextBox As TextBox, ByVal PercTextBox As TextBox)
        Dim valor1 = CDec(GetVal(Valor1TextBox.Text))
        Dim valor2 = CDec(GetVal(Valor2TextBox.Text))
        Dim total = valor1 + valor2

        Dim perc = 0D
        ' The share is that of the first box, for example 300 and 700 give a total of 1000 and
        ' 30.00; a zero or negative total leaves 0 and avoids dividing by zero.
        If total > 0 Then perc = valor1 / total * 100

        TotalTextBox.Text = total.ToString("###,###,##0.00")
        PercTextBox.Text = perc.ToString("###,###,##0.00")
    End Sub
End Class
