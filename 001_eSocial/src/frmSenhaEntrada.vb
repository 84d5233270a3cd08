Option Strict Off
Option Explicit On
Imports Welralix
Friend Class frmSenhaEntrada
	
	Const mcstrNomeModulo As String = "frmSenhaEntrada"
	
	Private mdb As AdoNetDatabase
	Private mrstMonitor As IRecordset
	Private mblnSenhaValida As Boolean
	Private mstrSenhaOperacional As String
	
	''' <summary>
	''' Fills and shows the login dialog modally, then returns True only if cmdOK_Click accepted the
	''' credentials. The database and monitor recordset are kept in fields so the click handler can
	''' use them. Both are released once the dialog closes.
	''' </summary>
	Public Function VerificaSenha(ByRef OwnerMdiForm As System.Windows.Forms.Form, ByVal BancoDados As AdoNetDatabase, ByRef Monitor As IRecordset, ByRef NomeBD As String) As Boolean
		
        txtNomeEmpresa.Text = NomeBD

        mdb = BancoDados
		
		mrstMonitor = Monitor
		' The operational password is stored in lowercase, and only when the monitor recordset has
		' a current row.
		If Monitor.EOF = True Then
		Else
			mstrSenhaOperacional = LCase("" & Monitor.FieldVal("SenhaOper"))
		End If
		
		dtpDataDia.Value = Today
		
		'inicializar o usuário da base de dados corrente
        MainShared.gUser = New Security
        MainShared.gUser.ConectarBD(mdb)

        Dim rs As IRecordset = mdb.ExecuteReader("SELECT * FROM Usuarios")

        ' When the Usuarios table is empty, two users are created from the monitor's manager and
        ' operational passwords. "Operador" is then saved as the remembered login name.
        If rs.RecordCount = 0 Then
            MainShared.gUser.AddUser("Administrador", CStr(mrstMonitor.FieldVal("SenhaGer")))
            MainShared.gUser.AddUser("Operador", CStr(mrstMonitor.FieldVal("SenhaOper")))
            txtNomeUsuario.Text = "Operador"
            Call ManipularArqIni((True))
        End If

        ' Loads the remembered user name into the form. On a first run this is the "Operador" just
        ' written above.
        Call ManipularArqIni((False))
		
		If System.Diagnostics.Debugger.IsAttached Then 	    'Utiliza nome de usuário e senha padronizados na fase de desenvolvimento.
		
			txtNomeUsuario.Text = "Administrador" : txtSenhaUsuario.Text = "@@"
		
		End If
		
        ' Makes sure the owner form is shown before it is used as the owner of the modal dialog.
        If OwnerMdiForm.CanFocus = False Then OwnerMdiForm.Show()

        ' Starts as False, so closing with Cancel or the window button returns a failed login.
        mblnSenhaValida = False

        ' Blocks until the form closes.
        Me.ShowDialog(OwnerMdiForm)
        System.Windows.Forms.Application.DoEvents()

        mrstMonitor = Nothing
        mdb = Nothing

        Return mblnSenhaValida
		
	End Function
	
	''' <summary>
	''' Keeps the login name under key User in the Login section of the INI file. Gravar True writes
	''' the current text. Gravar False reads it back, and falls back to "Operador" only when nothing
	''' is saved and the box is empty.
	''' </summary>
	Private Sub ManipularArqIni(ByVal Gravar As Boolean)
		
		Dim objIni As New CAdmINI
		Dim strValor As String
		
		objIni.NomeArquivo = MyApp.ArquivoIni
		
        objIni.NomeSecao = "Login"

        If Gravar Then
            objIni.GravarValorString("User", (Me.txtNomeUsuario.Text))
        Else
            strValor = objIni.ObterValorString("User", Nothing)
            If Len(strValor) > 0 Then
                txtNomeUsuario.Text = strValor
            ElseIf Len(txtNomeUsuario.Text) = 0 Then
                txtNomeUsuario.Text = "Operador"
            End If
        End If
		
	End Sub
	
	Private Sub cmdCancelar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancelar.Click
		Me.Close()
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        ' On failure the password is cleared and the form stays open for another try.
        If Not MainShared.gUser.Autenticar(txtNomeUsuario.Text, txtSenhaUsuario.Text) Then
            MsgBox("Usuário não cadastrado ou senha inválida.", MsgBoxStyle.Critical)
            txtSenhaUsuario.Text = Nothing
            txtNomeUsuario.Focus()
        Else
            Call ManipularArqIni((True))
            ' DataDia is written back only when the database is writable, the monitor has a row
            ' and the date differs. For example, a stored date of yesterday with the picker on
            ' today edits and updates the record.
            If MainShared.gclsBancoDados.SomenteLeitura = False Then
                If mrstMonitor.EOF = True Then
                Else
                    If Me.dtpDataDia.Value <> mrstMonitor.FieldVal("DataDia") Then
                        With mrstMonitor
                            .Edit()
                            .FieldVal("DataDia") = Me.dtpDataDia.Value
                            .Update(False)
                        End With
                    End If
                End If
            End If
            mblnSenhaValida = True
            Me.Close()
        End If
		
	End Sub
	
    Private Sub frmSenhaEntrada_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        ' Any error while focusing the password box is ignored, so activation never fails.
        On Error Resume Next

        Me.txtSenhaUsuario.Focus()

    End Sub

    Private Sub frmSenhaEntrada_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed

    End Sub


    ''' <summary>
    ''' Each text box passes itself to SelTextBox when it receives focus.
    ''' </summary>
    Private Sub txtNomeUsuario_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtNomeUsuario.Enter

        SelTextBox(Me.txtNomeUsuario)

    End Sub

    Private Sub txtSenha_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSenha.Enter
        SelTextBox(txtSenha)
    End Sub


    Private Sub txtSenhaUsuario_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSenhaUsuario.Enter

        SelTextBox(txtSenhaUsuario)

    End Sub
End Class
