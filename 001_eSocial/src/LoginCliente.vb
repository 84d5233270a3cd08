Imports System.Text

Public Class LoginCliente

    ''' <summary>
    ''' Set to True only by a successful OK click. ExibirDialogo reads it after ShowDialog returns,
    ''' so closing the window any other way counts as a failed login.
    ''' </summary>
    Private _dadosEstaoOk As Boolean
    ''' <summary>
    ''' Holds the client passed to ExibirDialogo so that btnOK_Click can validate against it while
    ''' the modal dialog is open.
    ''' </summary>
    Private _cliente As Cliente

    Public Function ExibirDialogo(ByVal cliente As Cliente) As Boolean
        ' Reset on each call so that a True value left by an earlier display of the form cannot
        ' let a cancelled dialog through.
        _dadosEstaoOk = False
        _cliente = cliente

        '----------------------------------------------------
        'Recupera os dados do login da sessão anterior:
        Dim identCliente As String
        Dim senhaCliente As String
        ' Both values come back by reference. The password arrives already decoded, and it is
        ' empty when nothing has been stored.
        LoginClienteHelper.ObterInfosRegistroWindows(identCliente, senhaCliente)

        mskIdentCliente.Text = identCliente
        txtSenhaCliente.Text = senhaCliente

        '----------------------------------------------------

        Me.ShowDialog()

        If Not _dadosEstaoOk Then
            Return False
        End If

        ' Reached only after btnOK_Click has validated the typed identification and password
        ' against this same client.
        _cliente.ArmazenarLogin()
        Return True
    End Function

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        ' On failure the form stays open with both fields marked. On success the error marks are
        ' cleared, the flag is set and the form closes.
        If _cliente.ValidarCliente(mskIdentCliente.Text, txtSenhaCliente.Text) = False Then
            ErrorProvider.SetError(mskIdentCliente, "Identificação ou senha do cliente incorretos.")
            ErrorProvider.SetError(txtSenhaCliente, "Identificação ou senha do cliente incorretos.")

            MsgBox("Identificação ou senha do cliente incorretos.")
            ' Setting None keeps the modal dialog open after the error message, so the user can
            ' correct the data and retry.
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        End If

        ErrorProvider.SetError(mskIdentCliente, String.Empty)
        ErrorProvider.SetError(txtSenhaCliente, String.Empty)
        _dadosEstaoOk = True
        Close()

    End Sub

    Private Sub btnCancelar_Click(sender As System.Object, e As System.EventArgs) Handles btnCancelar.Click
        _dadosEstaoOk = False
        Close()
    End Sub

    Private Sub mskIdentCliente_Validated(sender As System.Object, e As System.EventArgs)
        ' The check follows whichever option is selected, CNPJ or CPF.
        If optCnpj.Checked And Not LoginClienteHelper.ValidarCnpj(mskIdentCliente.Text) Then
            ErrorProvider.SetError(mskIdentCliente, "CNPJ inválido.")
        ElseIf optCpf.Checked And Not LoginClienteHelper.ValidarCpf(mskIdentCliente.Text) Then
            ErrorProvider.SetError(mskIdentCliente, "CPF inválido.")
        Else
            ErrorProvider.SetError(mskIdentCliente, String.Empty)
        End If
    End Sub

    Private Sub optCnpj_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optCnpj.CheckedChanged
        If optCnpj.Checked Then
            lblIdentCliente.Text = "CNPJ:"
            mskIdentCliente.Mask = "00,000,000/0000-00"
        End If
    End Sub
    Private Sub optCpf_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles optCpf.CheckedChanged
        If optCpf.Checked Then
            lblIdentCliente.Text = "CPF:"
            mskIdentCliente.Mask = "000,000,000-00"
        End If
    End Sub

    Private Sub LoginCliente_Activated(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles MyBase.Activated
        ' This runs on every activation, including when the form regains focus after a message
        ' box. Checking optCnpj fires its CheckedChanged handler, which sets the CNPJ label and
        ' mask.
        Me.optCnpj.Checked = True
        Me.mskIdentCliente.Focus()
    End Sub

End Class

Class LoginClienteHelper
    ''' <summary>
    ''' A stored login is tried first, and the dialog appears only if that fails. The license check
    ''' then applies to either path. False tells the caller to stop.
    ''' </summary>
    Public Shared Function ClienteLiberado() As Boolean
        Dim cliente As New Cliente()

        If Not cliente.RecuperarLogin() Then
            Dim frmLogin As New LoginCliente()

            If Not frmLogin.ExibirDialogo(cliente) Then
                MsgBox("Não foi possível validar o cliente, o programa será terminado.")
                Return False
            End If
        End If

        If Not cliente.TemLicencaEsocial() Then
            MsgBox("Cliente não liberado para uso da versão oficial do eSocial, o programa será terminado.")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Each character is XORed with the key byte at the same position. Applying the function twice
    ''' restores the input, so the same call encodes on write and decodes on read. Nothing yields an
    ''' empty string.
    ''' </summary>
    Public Shared Function EncryptDecryptPassword(password As String) As String
        If password Is Nothing Then Return String.Empty
        Dim sb As StringBuilder = New StringBuilder(password)
        Dim sbPass As StringBuilder = New StringBuilder(password.Length)

        Dim strKey As Byte() = New Byte() {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, _
            16, 17, 18, 19, 20}

        Dim c As Char

        Dim m As Integer
        For m = 0 To password.Length - 1
            c = sb(m)
            c = ChrW(Convert.ToInt16(c) Xor strKey(m))
            sbPass.Append(c)
        Next m
        Return sbPass.ToString()
    End Function


    Public Shared Function ValidarCnpj(ByRef cnpj As String, Optional ByVal formatar As Boolean = False) As Boolean
        Dim I%
        Dim Mult%
        Dim Fator%
        Dim Soma%
        Dim DV1%
        Dim DV2%
        Dim isOK As Boolean

        ' Only a bare 14-character string passes this check, so punctuated input is rejected. A
        ' value of zero is also rejected.
        If Len(cnpj) <> 14 Or Val(cnpj) = 0 Then Return False

        Fator = 5
        I = 1

        ' The first 12 digits are weighted 5,4,3,2,9,8,7,6,5,4,3,2. A remainder r gives a check
        ' digit of 11-r, or 0 when r is 0 or 1. For example, r=3 gives 8.
        Do Until I > 12
            Mult = Val(Mid(cnpj, I, 1)) * Fator
            Soma = Soma + Mult
            Fator = IIf(Fator > 2, Fator - 1, 9)
            I = I + 1
        Loop
        DV1 = Soma Mod 11
        DV1 = IIf(DV1 > 1, 11 - DV1, 0)

        Soma = 0
        Fator = 6
        I = 1
        ' The second check digit uses the first 13 digits, including DV1, with weights
        ' 6,5,4,3,2,9,8,7,6,5,4,3,2 and the same remainder rule.
        Do Until I > 13
            Mult = Val(Mid(cnpj, I, 1)) * Fator
            Soma = Soma + Mult
            Fator = IIf(Fator > 2, Fator - 1, 9)
            I = I + 1
        Loop
        DV2 = Soma Mod 11
        DV2 = IIf(DV2 > 1, 11 - DV2, 0)

        If DV1 = Val(Mid(cnpj, 13, 1)) And DV2 = Val(Mid(cnpj, 14, 1)) Then
            isOK = True
        End If
        ' Because cnpj is ByRef, the caller's variable is replaced with the formatted text, but
        ' only when the number is valid.
        If formatar And isOK Then
            cnpj = Edicao.FormatarCnpj(cnpj)
        End If
        Return isOK
    End Function

    Public Shared Function ValidarCpf(ByRef cpf As String, Optional ByVal formatar As Boolean = False) As Boolean
        Dim i As Integer
        Dim soma As Integer
        Dim digito1 As Integer
        Dim digito2 As Integer

        If Len(cpf) <> 11 Then
            Return False
        End If

        soma = 0
        For i = 1 To 9
            soma = soma + (Val(Mid(cpf, i, 1)) * (11 - i))
        Next i
        ' This computes 11 minus soma mod 11, where the weights run from 10 down to 2. A remainder
        ' of 0 or 1 gives 11 or 10, which maps to 0. For example, a remainder of 4 gives 7.
        digito1 = 11 - (soma - (Int(soma / 11) * 11))
        If (digito1 = 10) Or (digito1 = 11) Then
            digito1 = 0
        End If

        If digito1 <> Val(Mid(cpf, 10, 1)) Then
            Return False
        End If

        soma = 0
        ' The second digit adds the first check digit to the sum, with weights from 11 down to 2,
        ' and applies the same mapping.
        For i = 1 To 10
            soma = soma + (Val(Mid(cpf, i, 1)) * (12 - i))
        Next i
        digito2 = 11 - (soma - (Int(soma / 11) * 11))
        If (digito2 = 10) Or (digito2 = 11) Then
            digito2 = 0
        End If

        If digito2 <> Val(Mid(cpf, 11, 1)) Then
            Return False
        End If

        If formatar Then
            cpf = Edicao.FormatarCpf(cpf)
        End If

        Return True
    End Function

    Public Shared Function ObterChaveRegistroWindows() As Microsoft.Win32.RegistryKey
        Dim userKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        ' CreateSubKey opens the key under HKEY_CURRENT_USER, or creates it if absent. The caller
        ' owns the returned key and must close it.
        Dim appKey As Microsoft.Win32.RegistryKey = userKey.CreateSubKey("Software\Welralix Informática")

        userKey.Close()

        Return appKey
    End Function

    Public Shared Sub ObterInfosRegistroWindows(ByRef identCliente As String, ByRef senhaCliente As String)
        Dim appKey As Microsoft.Win32.RegistryKey = ObterChaveRegistroWindows()
        ' GetValue returns Nothing for a missing value. The decode step turns a missing password
        ' into an empty string.
        identCliente = appKey.GetValue("IdentCliente")
        senhaCliente = appKey.GetValue("SenhaCliente")
        senhaCliente = EncryptDecryptPassword(senhaCliente)

        appKey.Close()
    End Sub

    Public Shared Sub GravarInfosRegistroWindows(identCliente As String, senhaCliente As String)
        Dim appKey As Microsoft.Win32.RegistryKey = ObterChaveRegistroWindows()

        appKey.SetValue("IdentCliente", identCliente)
        ' The password is stored encoded, and ObterInfosRegistroWindows reverses the encoding on
        ' read.
        appKey.SetValue("SenhaCliente", EncryptDecryptPassword(senhaCliente))

        appKey.Close()
    End Sub

End Class
