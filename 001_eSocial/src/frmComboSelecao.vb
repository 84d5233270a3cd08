' Drop-down form that picks which employee records later queries cover: all, the current company,
' the current employee, or a custom selection by salary type plus either ranges or comma-separated
' lists over Empresa, CodDepto, CodCargo, Sindicato, Horario and Matricula, with a name range as
' an alternative to Matricula. Exibir positions the form against a toolbar combo box, shows it and
' loads the saved choice from the INI section through AdmSelecao. On OK, AdmSelecao reads the
' controls back, rebuilds the stored SQL fragments and writes the choice to the INI file. Cancel,
' OK or loss of activation close the form. The SQL properties add the pre-selection filter and the
' current user's restrictions to the stored fragments each time they are read.
Imports Welralix.Sped.Esocial

Friend Class frmComboSelecao
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Member order matters: each value is also the index of its optSelecao button and the number
	''' stored under "Tipo Seleção" in the INI file.
	''' </summary>
	Enum ESelecao
		slcTodos
		slcEmpresaCorrente
		slcCorrente
		slcSelecao
	End Enum
	
	Private Const mcstrNomeModulo As String = "frmComboSelecao"
	
	Private Const mcVirgula As String = ","
	Private Const mcZero As String = "0"
	
	Private Const mcUBCamposIntCont As Short = 13
	Private Const mcUBCamposIntDesc As Short = 5
	
	''' <summary>
	''' Index of the start box of each txtIntervalo pair; the end box is the next index, so Empresa
	''' uses 0 and 1, Matricula 10 and 11 and the name range 12 and 13.
	''' </summary>
	Private Const mcIdx_Emp As Short = 0
	Private Const mcIdx_Depto As Short = 2
	Private Const mcIdx_Cargo As Short = 4
	Private Const mcIdx_Sind As Short = 6
	Private Const mcIdx_Hor As Short = 8
	Private Const mcIdx_Mat As Short = 10
	Private Const mcIdx_Nome As Short = 12
	
	''' <summary>
	''' Index into txtLista, mintMaxLength and the list arrays of AdmSelecao, in the same field
	''' order as the interval pairs.
	''' </summary>
	Private Const mcIdx_ListaEmp As Short = 0
	Private Const mcIdx_ListaDepto As Short = 1
	Private Const mcIdx_ListaCargo As Short = 2
	Private Const mcIdx_ListaSind As Short = 3
	Private Const mcIdx_ListaHor As Short = 4
	Private Const mcIdx_ListaMat As Short = 5
	
	''' <summary>
	''' Maximum digits per list item, copied on load from the MaxLength of each interval start box;
	''' txtLista_KeyPress and txtLista_Leave use it to cap each comma-separated item.
	''' </summary>
	Private mintMaxLength(5) As Short
	
	''' <summary>
	''' Full employee query built by AdmSelecao; SQLSelecao adds the pre-selection and user
	''' restrictions when read.
	''' </summary>
	Private mstrSQLSelecao As String
	''' <summary>
	''' Company query, filtered only by the Empresa clause with its "f." alias removed.
	''' </summary>
	Private mstrSQLSelecaoEmpresa As String
	''' <summary>
	''' The same conditions as mstrSQLSelecao without the Empresa clause and without SELECT or
	''' WHERE, so it can be appended to another query.
	''' </summary>
	Private mstrSQLSelecaoFuncs As String
	Private menmSelecao As ESelecao
	
	Private chkSalario As List(Of CheckBox)
	Private fraIntervalo As List(Of GroupBox)
	Private optCampo As List(Of RadioButton)
	Private optIntervalo As List(Of RadioButton)
	Private optSelecao As List(Of RadioButton)
	Private txtIntervalo As List(Of TextBox)
	Private txtLista As List(Of TextBox)
	
	''' <summary>
	''' Combo box the form drops down from: it is positioned against it and its text shows the
	''' chosen option.
	''' </summary>
	Private _selecaoComboBox As ToolStripComboBox
	
	''' <summary>
	''' True from Exibir until the form closes; a second Exibir call while it is set closes the
	''' form, and SetTamanhoNormal does nothing while it is False.
	''' </summary>
	Private _emExibicao As Boolean
	
	
	Private Sub cmdAjuda_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAjuda.Click
		
	End Sub
	
	Private Sub cmdCancelar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancelar.Click
		
		Me.Close()
		
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim lngEmpresa As Short
		Dim lngMatricula As Integer
		Dim blnRefresh As Boolean
		
		' Nothing is applied unless the form's fields pass validation.
		If Not modWelralix.CamposForamValidados(Me, cmdOK) Then Exit Sub
		
		' Only a custom selection in range mode is checked. Pairs (0,1) to (10,11) are compared as
		' text, which orders numbers correctly only because txtIntervalo_Validating pads them to
		' the same length, e.g. "009" < "010". Empty Matricula boxes compare equal and pass.
		If optSelecao(3).Checked Then
			If optIntervalo(0).Checked Then
				For i As Short = 0 To 10 Step 2
					If txtIntervalo(i).Text > txtIntervalo(i + 1).Text Then
						MsgBox("O campo 'final' não pode ser maior que o campo 'inicial'.", MsgBoxStyle.Exclamation)
						txtIntervalo(i).Focus()
						Exit Sub
					End If
				Next 
			End If
		End If
		
		MyApp.SetWaitCursor()
		
		' When the navigation has to follow the selection, it refreshes first and may cancel; then
		' nothing is saved and the form stays open.
		blnRefresh = My.Forms.frmComboVisao.RefreshSelecao
		If blnRefresh Then
			If MyApp.nav.Atualizar(ENavegacaoAtualizar.navSelecao) = ENavegacaoAtualizarRetorno.navAcaoCancelada Then
				MyApp.ReleaseWaitCursor(False)
				Exit Sub
			End If
		End If
		
		' Reads the controls, rebuilds this form's SQL and saves the choice, so the navigation
		' refreshes below see the new selection.
		AdmSelecao(False, True)
		
		If blnRefresh Then
			With MyApp.nav
				' The position is taken before the current record is refreshed. If the company
				' changed, the old company is restored; if the company is the same but the
				' employee changed, the old employee is restored.
				lngEmpresa = .EmpresaCorrente
				lngMatricula = .MatriculaCorrente
				
				.Atualizar(ENavegacaoAtualizar.navCorrente)
				
				If .EmpresaCorrente <> lngEmpresa Then _
					.Atualizar(ENavegacaoAtualizar.navEmpresa, 0, lngEmpresa)
				
				If .EmpresaCorrente = lngEmpresa Then _
					If .MatriculaCorrente <> lngMatricula Then _
						.Atualizar(ENavegacaoAtualizar.navMatricula, lngMatricula)
			End With
		End If
		
		Me.Close()
		
		MyApp.ReleaseWaitCursor(False)
		
	End Sub
	
	''' <summary>
	''' Restores all salary types, full ranges for each field, Matricula mode and empty lists; the
	''' range ends match the limits AdmSelecao accepts.
	''' </summary>
	Private Sub cmdPadrao_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPadrao.Click
		Dim chk As CheckBox
		
		For Each chk In chkSalario
			chk.Checked = True
		Next chk
		
		txtIntervalo(0).Text = "001"
		txtIntervalo(1).Text = "999"
		txtIntervalo(2).Text = New String("0"c, 6)
		txtIntervalo(3).Text = New String("9"c, 6)
		txtIntervalo(4).Text = "0000"
		txtIntervalo(5).Text = "9999"
		txtIntervalo(6).Text = "000"
		txtIntervalo(7).Text = "999"
		txtIntervalo(8).Text = "000"
		txtIntervalo(9).Text = "999"
		txtIntervalo(10).Text = "000001"
		txtIntervalo(11).Text = "999999"
		optCampo(0).Checked = True
		
		txtLista(0).Text = vbNullString
		txtLista(1).Text = vbNullString
		txtLista(2).Text = vbNullString
		txtLista(3).Text = vbNullString
		txtLista(4).Text = vbNullString
		txtLista(5).Text = vbNullString
		
	End Sub
	
	''' <summary>
	''' Puts focus on the first box of whichever custom panel is showing.
	''' </summary>
	Private Sub frmComboSelecao_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		
		If fraCustom.Visible Then
			If fraIntervalo(0).Visible Then
				txtIntervalo(0).Focus()
			Else
				txtLista(0).Focus()
			End If
		End If
		
	End Sub
	
	''' <summary>
	''' Losing activation closes the form, so it behaves like a drop-down that disappears when the
	''' user clicks elsewhere.
	''' </summary>
	Private Sub frmComboSelecao_Deactivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Deactivate
		
		On Error GoTo 0
		
		Me.Close()
		
	End Sub
	
	Private Sub frmComboSelecao_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		' Designer controls with these name prefixes are gathered into lists whose positions act
		' as indexes. Each group shares one handler that finds its index with IndexOf.
		chkSalario = HelperVB6WinForms.GetControlArray(Of CheckBox)(Me, "_chkSalario_")
		fraIntervalo = HelperVB6WinForms.GetControlArray(Of GroupBox)(Me, "_fraIntervalo_")
		optCampo = HelperVB6WinForms.GetControlArray(Of RadioButton)(Me, "_optCampo_")
		optIntervalo = HelperVB6WinForms.GetControlArray(Of RadioButton)(Me, "_optIntervalo_")
		optSelecao = HelperVB6WinForms.GetControlArray(Of RadioButton)(Me, "_optSelecao_")
		txtIntervalo = HelperVB6WinForms.GetControlArray(Of TextBox)(Me, "_txtIntervalo_")
		txtLista = HelperVB6WinForms.GetControlArray(Of TextBox)(Me, "_txtLista_")
		
		For Each opt As RadioButton In optCampo
			AddHandler opt.CheckedChanged, AddressOf optCampo_CheckedChanged
		Next
		
		For Each opt As RadioButton In optIntervalo
			AddHandler opt.CheckedChanged, AddressOf optIntervalo_CheckedChanged
		Next
		
		For Each opt As RadioButton In optSelecao
			AddHandler opt.CheckedChanged, AddressOf optSelecao_CheckedChanged
		Next
		
		For Each txt As TextBox In txtIntervalo
			AddHandler txt.Enter, AddressOf txtIntervalo_Enter
			AddHandler txt.KeyPress, AddressOf txtIntervalo_KeyPress
			AddHandler txt.Validating, AddressOf txtIntervalo_Validating
		Next
		
		For Each txt As TextBox In txtLista
			AddHandler txt.Enter, AddressOf txtLista_Enter
			AddHandler txt.KeyPress, AddressOf txtLista_KeyPress
			AddHandler txt.Leave, AddressOf txtLista_Leave
		Next
		
		' Department boxes take six characters; this must come before the copies below so
		' department list items get the same limit.
		txtIntervalo(2).MaxLength = 6
		txtIntervalo(3).MaxLength = 6
		
		mintMaxLength(mcIdx_ListaEmp) = CShort(txtIntervalo(mcIdx_Emp).MaxLength)
		mintMaxLength(mcIdx_ListaDepto) = CShort(txtIntervalo(mcIdx_Depto).MaxLength)
		mintMaxLength(mcIdx_ListaCargo) = CShort(txtIntervalo(mcIdx_Cargo).MaxLength)
		mintMaxLength(mcIdx_ListaSind) = CShort(txtIntervalo(mcIdx_Sind).MaxLength)
		mintMaxLength(mcIdx_ListaHor) = CShort(txtIntervalo(mcIdx_Hor).MaxLength)
		mintMaxLength(mcIdx_ListaMat) = CShort(txtIntervalo(mcIdx_Mat).MaxLength)
		
	End Sub
	
	Private Sub frmComboSelecao_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		' Cleared however the form was closed, so the next Exibir shows the form instead of
		' closing it.
		_emExibicao = False
	End Sub
	
	''' <summary>
	''' Option 0 enables the Matricula range (boxes 10 and 11) and disables and clears the name
	''' range (12 and 13); option 1 does the opposite. A Matricula range that is empty when
	''' re-enabled gets the full 000001 to 999999 default.
	''' </summary>
	Private Sub optCampo_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Short = CShort(optCampo.IndexOf(CType(eventSender, RadioButton)))
		Dim k As Integer
		Dim j As Integer
		Dim i As Integer
		
		If Index = 0 Then
			j = mcIdx_Mat
			i = mcIdx_Nome
		Else
			j = mcIdx_Nome
			i = mcIdx_Mat
		End If
		With txtIntervalo(j)
			.Enabled = True
			.BackColor = System.Drawing.SystemColors.Window
			If fraIntervalo(0).Visible Then .Focus()
		End With
		With txtIntervalo(j + 1)
			.Enabled = True
			.BackColor = System.Drawing.SystemColors.Window
		End With
		If j = 10 Then
			If Len(txtIntervalo(10).Text) = 0 Then
				txtIntervalo(10).Text = "000001"
				txtIntervalo(11).Text = "999999"
			End If
		End If
		For k = i To i + 1
			With txtIntervalo(k)
				.Enabled = False
				.BackColor = System.Drawing.SystemColors.Control
				.Text = vbNullString
			End With
		Next
	End Sub
	
	''' <summary>
	''' Option 0 shows the range panel in the taller layout and picks Matricula or name mode by
	''' whether a Matricula start is present. Option 1 shows the list panel in the shorter layout.
	''' The buttons follow the panel's bottom edge in both cases.
	''' </summary>
	Private Sub optIntervalo_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Short = CShort(optIntervalo.IndexOf(CType(eventSender, RadioButton)))
		
		If Index = 0 Then
			Me.Height = 504
			fraCustom.Height = 349
			optIntervalo(1).Top = 316
			fraIntervalo(1).Visible = False
			fraIntervalo(0).Visible = True
			If Len(txtIntervalo(10).Text) > 0 Then
				optCampo(0).Checked = True
			Else
				optCampo(1).Checked = True
			End If
			If fraIntervalo(0).Visible Then txtIntervalo(0).Focus()
			
			cmdOK.Top = 470
			cmdPadrao.Top = 470
			cmdCancelar.Top = 470
			cmdAjuda.Top = 470
		Else
			Me.Height = 468
			fraCustom.Height = 313
			optIntervalo(1).Top = 144
			fraIntervalo(1).Top = 144
			fraIntervalo(0).Visible = False
			fraIntervalo(1).Visible = True
			If fraIntervalo(1).Visible Then txtLista(0).Focus()
			
			cmdOK.Top = 434
			cmdPadrao.Top = 434
			cmdCancelar.Top = 434
			cmdAjuda.Top = 434
		End If
	End Sub
	
	''' <summary>
	''' Options 0 to 2 shrink the form to its compact layout. Option 3 widens it, shows the custom
	''' panel, reruns the current range or list choice to lay it out, and repositions the window
	''' against the combo box. In every case the combo box shows the chosen option's caption.
	''' </summary>
	Private Sub optSelecao_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Short = CShort(optSelecao.IndexOf(CType(eventSender, RadioButton)))
		Select Case Index
			Case 0, 1, 2
				If Me.Width > 190 Then SetTamanhoNormal()
				
			Case 3
				Me.Width = 427
				fraCustom.Visible = True
				
				If optIntervalo(0).Checked Then
					optIntervalo_CheckedChanged(optIntervalo(0), New System.EventArgs())
				Else
					optIntervalo_CheckedChanged(optIntervalo(1), New System.EventArgs())
				End If
				
				cmdOK.Left = 200
				cmdCancelar.Left = 272
				cmdAjuda.Left = 344
				cmdPadrao.Visible = True
				
				FormsShared.PosicionarJanela(_selecaoComboBox.ComboBox, Me, False)
		End Select
		
		_selecaoComboBox.Text = optSelecao(Index).Text
		
	End Sub
	
	Private Sub txtIntervalo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Call modWelralix.SelTextBox(eventSender)
	End Sub
	
	''' <summary>
	''' Range boxes 0 to 11 accept only digits and Backspace, while name boxes 12 and 13 take any
	''' key. A rejected key becomes character 0 and is marked handled.
	''' </summary>
	Private Sub txtIntervalo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		Dim Index As Short = CShort(txtIntervalo.IndexOf(CType(eventSender, TextBox)))
		
		Select Case Index
			Case Is < 12
				Select Case KeyAscii
					Case 48 To 57, 8
					Case Else
						KeyAscii = 0
						Beep()
				End Select
		End Select
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Cancel is never set, so this only normalizes text and does not hold focus. Name boxes are
	''' untouched, and department boxes go through modDepto.FormatarDeptoStr. Other boxes are
	''' rewritten as numbers with a zero mask as long as MaxLength. Empty or zero Empresa and
	''' Matricula values become 1, so a blank box 0 with MaxLength 3 becomes "001".
	''' </summary>
	Private Sub txtIntervalo_Validating(ByVal eventSender As Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs)
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim Index As Short = CShort(txtIntervalo.IndexOf(CType(eventSender, TextBox)))
		
		If Index >= 12 Then GoTo EventExitSub
		
		With txtIntervalo(Index)
			Dim lngValor As Integer
			
			If Index = 2 Or Index = 3 Then
				.Text = modDepto.FormatarDeptoStr(.Text, True)
				
			Else
				lngValor = CInt(Val(.Text))
				
				If lngValor = 0 Then
					If Index = 0 Or Index = 1 Or Index = 10 Or Index = 11 Then _
						lngValor = 1
				End If
				.Text = modHelperVB6.Vb6Format(lngValor, New String("0"c, .MaxLength))
				
			End If
		End With
		
EventExitSub:
		eventArgs.Cancel = Cancel
	End Sub
	
	Private Sub txtLista_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Call modWelralix.SelTextBox(eventSender)
	End Sub
	
	''' <summary>
	''' Backspace and Ctrl+C, Ctrl+V, Ctrl+X and Ctrl+Z pass through. A digit is refused when the
	''' item at the caret, measured after removing any selected text, already has mintMaxLength
	''' digits. Any other key becomes a comma, but only when the caret is past the start and no
	''' comma sits directly before or after it, so typing never yields a leading or doubled comma.
	''' </summary>
	Private Sub txtLista_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
		Dim strValor As String
		Dim intPos As Integer
		Dim intPosL As Integer
		Dim intPosP As Integer
		Dim lngTam As Integer
		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		Dim Index As Short = CShort(txtLista.IndexOf(CType(eventSender, TextBox)))
		Dim blnVirgula As Boolean
		
		Select Case KeyAscii
			Case 8
			Case 3, 22, 24, 26
			Case 48 To 57
				With txtLista(Index)
					If .SelectionLength > 0 Then
						strValor = Strings.Left(.Text, .SelectionStart) & Mid(.Text, .SelectionStart + .SelectionLength + 1)
					Else
						strValor = .Text
					End If
					
					If .SelectionStart < 1 Then
						intPosP = 1
					Else
						intPosP = .SelectionStart
					End If
					
					' Example with a limit of 3, text "12,345" and the caret at the end
					' (SelectionStart 6): the comma before is at 3 and none follows, so intPos is
					' 7. That gives 7 - 3 - 1 = 3 digits, and the key is refused.
					intPosL = InStrRev(strValor, mcVirgula, intPosP)
					intPos = InStr(intPosL + 1, strValor, mcVirgula)
					
					If intPos = 0 Then _
						intPos = Len(strValor) + 1
					
					lngTam = intPos - intPosL - 1
					
				End With
				
				If lngTam >= mintMaxLength(Index) Then
					KeyAscii = 0
					Beep()
				End If
				
			Case Else
				With txtLista(Index)
					' Mid is 1-based and SelectionStart 0-based, so these read the characters just
					' before and just after the caret.
					If .SelectionStart > 0 Then
						If Mid(.Text, .SelectionStart, 1) <> mcVirgula Then
							If Mid(.Text, .SelectionStart + 1, 1) <> mcVirgula Then
								blnVirgula = True
							End If
						End If
					End If
				End With
				
				If Not blnVirgula Then
					KeyAscii = 0
					Beep()
				Else
					KeyAscii = 44
				End If
				
		End Select
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Normalizes the list. Items are trimmed, cut to the maximum digits and converted with Val, so
	''' leading zeros disappear. Zeros are dropped for Empresa and Matricula, departments are
	''' formatted by modDepto.FormatarDeptoStr, and the trailing comma is removed. For example, an
	''' Empresa list " 007,0, 12" becomes "7,12".
	''' </summary>
	Private Sub txtLista_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Short = CShort(txtLista.IndexOf(CType(eventSender, TextBox)))
		Dim i As Integer
		Dim lngValor As Integer
		Dim X() As String
		Dim blnZero As Boolean
		Dim strItem As String
		Dim strValor As String = Nothing
		X = Split(txtLista(Index).Text, ",")
		For i = LBound(X) To UBound(X)
			strItem = Trim(X(i))
			If Len(strItem) > mintMaxLength(Index) Then strItem = Strings.Left(strItem, mintMaxLength(Index))
			lngValor = CInt(Val(strItem))
			blnZero = (lngValor = 0)
			blnZero = (blnZero And (Index = mcIdx_ListaEmp Or Index = mcIdx_ListaMat))
			
			If Not blnZero Then
				If Index = mcIdx_ListaDepto Then
					strItem = modDepto.FormatarDeptoStr(strItem, True)
				Else
					strItem = CStr(lngValor)
				End If
				strValor = strValor & strItem & mcVirgula
			End If
		Next
		If Strings.Right(strValor, 1) = mcVirgula Then
			strValor = Strings.Left(strValor, Len(strValor) - 1)
		End If
		txtLista(Index).Text = strValor
	End Sub
	
	''' <summary>
	''' Sets the combo box without showing the form, so AdmSelecao(True) without CarregarControles
	''' can update its caption.
	''' </summary>
	Public Sub Init(ByVal selecaoComboBox As ToolStripComboBox)
		_selecaoComboBox = selecaoComboBox
	End Sub
	
	''' <summary>
	''' The form is shown hidden while AdmSelecao loads the saved choice and any requested option is
	''' applied, then made visible, so the layout changes are not seen. An opcao of slcSelecao
	''' forces list mode with only the company and Matricula lists filled; the two lists are only
	''' read.
	''' </summary>
	Public Sub Exibir(ByVal selecaoComboBox As ToolStripComboBox, Optional ByVal opcao As ESelecao = -1, Optional ByRef listaEmpresas As String = "", Optional ByRef listaMatriculas As String = "")
		If _emExibicao Then
			Me.Close()
			Return
		End If
		
		_selecaoComboBox = selecaoComboBox
		
		_emExibicao = True
		
		FormsShared.PosicionarJanela(_selecaoComboBox.ComboBox, Me, True)
		
		Visible = False
		
		Me.Show()
		
		AdmSelecao(True, True)
		
		If opcao <> -1 Then
			If opcao = ESelecao.slcSelecao Then
				optIntervalo(1).Checked = True
				txtLista(0).Text = listaEmpresas
				txtLista(1).Text = vbNullString
				txtLista(2).Text = vbNullString
				txtLista(3).Text = vbNullString
				txtLista(4).Text = vbNullString
				txtLista(5).Text = listaMatriculas
			End If
			
			' Checked last, so its handler lays out the form and sets the combo caption for the
			' final choice.
			optSelecao(CInt(opcao)).Checked = True
		End If
		
		Visible = True
		
	End Sub
	
	''' <summary>
	''' With LerINI True the choice is read from the INI section "Seleção"; with False it is read
	''' from the controls. Reading the INI with CarregarControles only fills the controls and keeps
	''' the stored SQL, while every other call rebuilds it. The INI is written when the controls
	''' were read, or when stored values were missing or invalid.
	''' </summary>
	Public Sub AdmSelecao(ByVal LerINI As Boolean, Optional ByVal CarregarControles As Boolean = False)
		Dim i As Integer
		Dim blnIgnorar As Boolean
		Dim blnControlesCarregados As Boolean
		Dim blnZero As Boolean
		Dim intTemp As Integer
		Dim intTemps(5) As Integer
		Dim strBuf As String
		Dim strItem() As String
		Dim blnTemp(6) As Boolean
		Dim strTemp(13) As String
		Dim strListas(5) As String
		Dim strCampos(5) As String
		Dim strSQLSalario As String = Nothing
		Dim strSQLEmpresa As String = Nothing
		Dim strSQLDepto As String = Nothing
		Dim strSQLCargo As String = Nothing
		Dim strSQLSindicato As String = Nothing
		Dim strSQLHorario As String = Nothing
		Dim strSQLMatricula As String = Nothing
		Dim intTemp2 As Short
		Dim lngValor As Integer
		Dim strItem2() As String
		Dim strValor As String
		
		With New CAdmINI
			.NomeArquivo = MyApp.ArquivoIni
			.NomeSecao = "Seleção"
			' Upper limits per list index, used as range-end defaults and as the largest list
			' value kept in the SQL.
			intTemps(0) = 999
			intTemps(1) = CInt(Val(New String("9"c, 6)))
			intTemps(2) = 9999
			intTemps(3) = 999
			intTemps(4) = 999
			intTemps(5) = 999999
			
			strCampos(0) = "f.Empresa"
			strCampos(1) = "f.CodDepto"
			strCampos(2) = "f.CodCargo"
			strCampos(3) = "f.Sindicato"
			strCampos(4) = "f.Horario"
			strCampos(5) = "f.Matricula"
			
			If LerINI Then
				' The default 255 is out of range, so a missing key falls back to slcTodos and
				' sets blnIgnorar, which makes the values be written back below.
				menmSelecao = .ObterValorLong("Tipo Seleção", 255)
				If menmSelecao < 0 Or menmSelecao > ESelecao.slcSelecao Then
					menmSelecao = ESelecao.slcTodos
					blnIgnorar = True
				End If
				
				intTemp = .ObterValorLong("Tipo Intervalo", 255)
				If intTemp < 0 Or intTemp > 1 Then
					intTemp = 0
					blnIgnorar = True
				End If
				
				' Seven flags, one per salary-type check box; any other count checks all types
				' without forcing a rewrite.
				strBuf = .ObterValorString("Tipos Salario")
				strItem = Split(strBuf, mcVirgula)
				If UBound(strItem) = 6 Then
					For i = LBound(blnTemp) To UBound(blnTemp)
						blnTemp(i) = (Val(strItem(i)) <> 0)
					Next
				Else
					For i = LBound(blnTemp) To UBound(blnTemp)
						blnTemp(i) = True
					Next
				End If
				
				strBuf = .ObterValorString("Intervalos")
				strItem = Split(strBuf, mcVirgula)
				' Fourteen values are required: the 12 numeric range ends go through Val, while 12
				' and 13 are name bounds kept as text. Any other count restores full ranges and
				' forces a rewrite.
				If UBound(strItem) = 13 Then
					For i = 0 To 11
						strTemp(i) = CStr(Val(strItem(i)))
					Next
					strTemp(12) = strItem(12)
					strTemp(13) = strItem(13)
				Else
					strTemp(0) = "1"
					strTemp(1) = CStr(intTemps(0))
					strTemp(2) = mcZero
					strTemp(3) = CStr(intTemps(1))
					strTemp(4) = mcZero
					strTemp(5) = CStr(intTemps(2))
					strTemp(6) = mcZero
					strTemp(7) = CStr(intTemps(3))
					strTemp(8) = mcZero
					strTemp(9) = CStr(intTemps(4))
					strTemp(10) = "1"
					strTemp(11) = CStr(intTemps(5))
					strTemp(12) = vbNullString
					strTemp(13) = vbNullString
					blnIgnorar = True
				End If
				
				strListas(mcIdx_ListaEmp) = .ObterValorString("Lista Empresas")
				strListas(mcIdx_ListaDepto) = .ObterValorString("Lista Deptos")
				strListas(mcIdx_ListaCargo) = .ObterValorString("Lista Cargos")
				strListas(mcIdx_ListaSind) = .ObterValorString("Lista Sindicatos")
				strListas(mcIdx_ListaHor) = .ObterValorString("Lista Horários")
				strListas(mcIdx_ListaMat) = .ObterValorString("Lista Matrículas")
				
			Else
				' The checked button's index becomes the ESelecao value. The other controls are
				' read only for a custom selection.
				For Each optBtn As RadioButton In optSelecao
					If optBtn.Checked Then
						menmSelecao = optSelecao.IndexOf(optBtn)
					End If
				Next
				
				If menmSelecao = ESelecao.slcSelecao Then
					For i = LBound(blnTemp) To UBound(blnTemp)
						blnTemp(i) = chkSalario(i).Checked
					Next
					
					If optIntervalo(0).Checked Then
						intTemp = 0
						For i = 0 To 11
							strTemp(i) = CStr(Val(txtIntervalo(i).Text))
						Next
						strTemp(12) = txtIntervalo(12).Text
						strTemp(13) = txtIntervalo(13).Text
					Else
						intTemp = 1
						For i = 0 To 5
							strListas(i) = txtLista(i).Text
						Next
						
					End If
				End If
			End If
			
			If LerINI Then
				If CarregarControles Then
					blnControlesCarregados = True
					For i = LBound(blnTemp) To UBound(blnTemp)
						chkSalario(i).Checked = blnTemp(i)
					Next
					' Boxes 0 to 9 get their zero mask. A stored Matricula start above zero
					' restores the Matricula range; otherwise the name bounds are restored.
					' optIntervalo_CheckedChanged later picks the mode from whether box 10 is
					' filled.
					For i = 0 To 9
						With txtIntervalo(i)
							.Text = modHelperVB6.Vb6Format(strTemp(i), New String("0"c, .MaxLength))
						End With
					Next
					If Val(strTemp(10)) > 0 Then
						With txtIntervalo(10)
							.Text = modHelperVB6.Vb6Format(strTemp(10), New String("0"c, .MaxLength))
						End With
						With txtIntervalo(11)
							.Text = modHelperVB6.Vb6Format(strTemp(11), New String("0"c, .MaxLength))
						End With
					Else
						txtIntervalo(12).Text = strTemp(12)
						txtIntervalo(13).Text = strTemp(13)
					End If
					For i = 0 To 5
						txtLista(i).Text = strListas(i)
					Next
					If menmSelecao = ESelecao.slcSelecao Then
						optIntervalo(intTemp).Checked = True
					End If
					' Checking the option runs optSelecao_CheckedChanged, which sizes the form and
					' sets the combo caption.
					optSelecao(menmSelecao).Checked = True
				Else
					' Without controls, only the combo caption is refreshed.
					_selecaoComboBox.Text = SelecaoTitulo
				End If
			End If
			
			' blnControlesCarregados is set only when loading controls from the INI, so that call leaves
			' the stored SQL as it was. Every other call rebuilds it.
			If Not blnControlesCarregados Then
				If menmSelecao = ESelecao.slcSelecao Then
					' The loop exits at the first unchecked type, so i reaches 7 only when all are
					' checked and no filter is needed. Otherwise each checked index i becomes
					' TipoSalario i+1. With only boxes 0 and 2 checked, " OR f.TipoSalario=1 OR
					' f.TipoSalario=3" loses its leading " OR " and becomes "(f.TipoSalario=1 OR
					' f.TipoSalario=3)". With none checked the string stays empty and no salary
					' filter applies.
					For i = LBound(blnTemp) To UBound(blnTemp)
						If Not blnTemp(i) Then Exit For
					Next
					If i < 7 Then
						
						strSQLSalario = Nothing
						For i = LBound(blnTemp) To UBound(blnTemp)
							If blnTemp(i) Then strSQLSalario = strSQLSalario & " OR f.TipoSalario=" & (i + 1)
						Next
						If Len(strSQLSalario) > 0 Then strSQLSalario = "(" & Mid(strSQLSalario, 5) & ")"
					End If
					
					' Range values already went through Val, so they are plain numbers. A name
					' range replaces the Matricula range. Quotes are doubled, and "z" is appended
					' to the end bound so that, under ordinary collation, names that begin with
					' it, like "SOUZA LIMA" for an end of "SOUZA", still fall inside.
					If intTemp = 0 Then
						strSQLEmpresa = strCampos(0) & " Between " & strTemp(0) & " And " & strTemp(1)
						strSQLDepto = strCampos(1) & " Between " & strTemp(2) & " And " & strTemp(3)
						strSQLCargo = strCampos(2) & " Between " & strTemp(4) & " And " & strTemp(5)
						strSQLSindicato = strCampos(3) & " Between " & strTemp(6) & " And " & strTemp(7)
						strSQLHorario = strCampos(4) & " Between " & strTemp(8) & " And " & strTemp(9)
						
						If Len(strTemp(12)) = 0 Then
							strSQLMatricula = strCampos(5) & " Between " & strTemp(10) & " And " & strTemp(11)
						Else
							strSQLMatricula = "f.Nome Between '" & Replace(strTemp(12), "'", "''") & "' And '" & Replace(strTemp(13), "'", "''") & "z'"
						End If
					Else
						' Each list becomes an IN clause. Zeros are skipped for Empresa and
						' Matricula, and values above intTemps are skipped, so an Empresa list
						' "3,0,1500,7" gives "f.Empresa IN (3,7)". A list whose items are all
						' skipped adds no condition.
						For intTemp2 = 0 To 5
							If Len(strListas(intTemp2)) > 0 Then
								strItem2 = Split(strListas(intTemp2), ",")
								strValor = Nothing
								For j As Short = 0 To CShort(UBound(strItem2))
									lngValor = CInt(Val(strItem2(j)))
									
									blnZero = lngValor = 0 And (intTemp2 = mcIdx_ListaEmp Or intTemp2 = mcIdx_ListaMat)
									If Not blnZero Then _
										If lngValor <= intTemps(intTemp2) Then _
											strValor = strValor & lngValor & ","
								Next
								If Len(strValor) > 0 Then
									strValor = Strings.Left(strValor, Len(strValor) - 1)
									strValor = strCampos(intTemp2) & " IN (" & strValor & ")"
									Select Case intTemp2
										Case mcIdx_ListaEmp
											strSQLEmpresa = strValor
										Case mcIdx_ListaDepto
											strSQLDepto = strValor
										Case mcIdx_ListaCargo
											strSQLCargo = strValor
										Case mcIdx_ListaSind
											strSQLSindicato = strValor
										Case mcIdx_ListaHor
											strSQLHorario = strValor
										Case mcIdx_ListaMat
											strSQLMatricula = strValor
									End Select
								End If
							End If
						Next intTemp2
					End If
				End If
				
				' Clauses are joined with AND in a fixed order. Only the Empresa clause filters
				' the company query, with "f." removed because Empresas has no alias, and all
				' other clauses also go to mstrSQLSelecaoFuncs. Outside a custom selection every
				' clause is empty, and the employee query has no WHERE.
				mstrSQLSelecao = Nothing
				mstrSQLSelecaoEmpresa = "SELECT * FROM Empresas"
				mstrSQLSelecaoFuncs = Nothing
				
				If Len(strSQLEmpresa) > 0 Then
					mstrSQLSelecao = strSQLEmpresa
					mstrSQLSelecaoEmpresa = mstrSQLSelecaoEmpresa & " WHERE " & Replace(strSQLEmpresa, "f.", Nothing)
				End If
				If Len(strSQLDepto) > 0 Then
					mstrSQLSelecao = SQLAppend(mstrSQLSelecao, strSQLDepto)
					mstrSQLSelecaoFuncs = strSQLDepto
				End If
				If Len(strSQLCargo) > 0 Then
					mstrSQLSelecao = SQLAppend(mstrSQLSelecao, strSQLCargo)
					mstrSQLSelecaoFuncs = SQLAppend(mstrSQLSelecaoFuncs, strSQLCargo)
				End If
				If Len(strSQLSindicato) > 0 Then
					mstrSQLSelecao = SQLAppend(mstrSQLSelecao, strSQLSindicato)
					mstrSQLSelecaoFuncs = SQLAppend(mstrSQLSelecaoFuncs, strSQLSindicato)
				End If
				If Len(strSQLHorario) > 0 Then
					mstrSQLSelecao = SQLAppend(mstrSQLSelecao, strSQLHorario)
					mstrSQLSelecaoFuncs = SQLAppend(mstrSQLSelecaoFuncs, strSQLHorario)
				End If
				If Len(strSQLMatricula) > 0 Then
					mstrSQLSelecao = SQLAppend(mstrSQLSelecao, strSQLMatricula)
					mstrSQLSelecaoFuncs = SQLAppend(mstrSQLSelecaoFuncs, strSQLMatricula)
				End If
				If Len(strSQLSalario) > 0 Then
					mstrSQLSelecao = SQLAppend(mstrSQLSelecao, strSQLSalario)
					mstrSQLSelecaoFuncs = SQLAppend(mstrSQLSelecaoFuncs, strSQLSalario)
				End If
				
				If Len(mstrSQLSelecao) > 0 Then mstrSQLSelecao = " WHERE " & mstrSQLSelecao
				mstrSQLSelecao = "SELECT * FROM Funcionarios AS f" & mstrSQLSelecao
			End If
			
			If Not LerINI Or blnIgnorar Then
				.GravarValorLong("Tipo Seleção", CInt(menmSelecao))
				' Only the active mode's values are written, so the other mode's saved values stay
				' in the file.
				If menmSelecao = ESelecao.slcSelecao Then
					.GravarValorLong("Tipo Intervalo", intTemp)
					strBuf = Nothing
					For i = LBound(blnTemp) To UBound(blnTemp)
						' CShort(True) is -1, so Math.Abs stores 1 for checked and 0 for
						' unchecked; Mid then drops the leading comma, giving e.g.
						' "1,0,1,1,1,1,1".
						strBuf = strBuf & "," & Math.Abs(CShort(blnTemp(i)))
					Next
					strBuf = Mid(strBuf, 2)
					
					.GravarValorString("Tipos Salario", strBuf)
					
					If intTemp = 0 Then
						strBuf = Join(strTemp, mcVirgula)
						.GravarValorString("Intervalos", strBuf)
					Else
						.GravarValorString("Lista Empresas", strListas(mcIdx_ListaEmp))
						.GravarValorString("Lista Deptos", strListas(mcIdx_ListaDepto))
						.GravarValorString("Lista Cargos", strListas(mcIdx_ListaCargo))
						.GravarValorString("Lista Sindicatos", strListas(mcIdx_ListaSind))
						.GravarValorString("Lista Horários", strListas(mcIdx_ListaHor))
						.GravarValorString("Lista Matrículas", strListas(mcIdx_ListaMat))
					End If
				End If
			End If
		End With
		
	End Sub
	
	''' <summary>
	''' Compact layout for options 0 to 2; it does nothing unless the form is on display.
	''' </summary>
	Private Sub SetTamanhoNormal()
		If Not _emExibicao Then Return
		
		Me.Height = 188
		Me.Width = 263
		
		fraCustom.Visible = False
		cmdPadrao.Visible = False
		
		fraIntervalo(0).Visible = False
		fraIntervalo(1).Visible = False
		cmdOK.Left = 24
		cmdOK.Top = 152
		cmdCancelar.Left = 96
		cmdCancelar.Top = 152
		cmdAjuda.Left = 168
		cmdAjuda.Top = 152
		
		FormsShared.PosicionarJanela(_selecaoComboBox.ComboBox, Me, False)
		
	End Sub
	
	''' <summary>
	''' Appends the pre-selection filter for slcEmpresaCorrente or slcCorrente to the stored
	''' employee query. The user's restriction query is then added with AND when the text already
	''' contains WHERE, and with WHERE otherwise.
	''' </summary>
	Public ReadOnly Property SQLSelecao() As String
		Get
			Dim strSQL As String
			Dim strWhere As String = Nothing
			Dim strRestricao As String
			
			Select Case menmSelecao 'Pré-Selecao
				Case ESelecao.slcEmpresaCorrente
					strWhere = " WHERE f.Empresa=" & MyApp.nav.EmpresaCorrente
				Case ESelecao.slcCorrente
					With MyApp.nav
						strWhere = " WHERE f.Empresa=" & .EmpresaCorrente & " AND f.Matricula=" & .MatriculaCorrente
					End With
			End Select
			
			strSQL = mstrSQLSelecao & strWhere
			
			If MainShared.gUser.UsuarioTemRestricoes Then
				strRestricao = MainShared.gUser.GetUserRestrictionsQuery
				If Len(strRestricao) > 0 Then
					If InStr(1, strSQL, "WHERE") > 0 Then
						strSQL = strSQL & " AND " & strRestricao
					Else
						strSQL = strSQL & " WHERE " & strRestricao
					End If
				End If
			End If
			
			Return strSQL
			
		End Get
	End Property
	
	''' <summary>
	''' "SELECT * FROM Funcionarios AS f" is 31 characters and " WHERE " 7 more, so text from
	''' position 39 is the condition alone; a query with no WHERE gives an empty result.
	''' </summary>
	Public ReadOnly Property SQLSelecaoWhere() As String
		Get
			Return Mid(SQLSelecao, 39)
		End Get
	End Property
	
	''' <summary>
	''' Company counterpart of SQLSelecao: both pre-selection options filter by the current company.
	''' The restriction text read from MainShared.gUser has "f." removed to match the unaliased
	''' Empresas table.
	''' </summary>
	Public ReadOnly Property SQLSelecaoEmpresa() As String
		Get
			Dim strSQL As String
			Dim strWhere As String = Nothing
			Dim strRestricao As String
			
			Select Case menmSelecao 'Pré-Selecao
				Case ESelecao.slcEmpresaCorrente, ESelecao.slcCorrente
					strWhere = " WHERE Empresa=" & MyApp.nav.EmpresaCorrente
			End Select
			
			strSQL = mstrSQLSelecaoEmpresa & strWhere
			
			If MainShared.gUser.UsuarioTemRestricoes Then
				strRestricao = MainShared.gUser(Security.EAreaRestricao._AreaRestricaoMin)
				If Len(strRestricao) > 0 Then
					strRestricao = Replace(strRestricao, "f.", Nothing)
					If InStr(1, strSQL, "WHERE") > 0 Then
						strSQL = strSQL & " AND " & strRestricao
					Else
						strSQL = strSQL & " WHERE " & strRestricao
					End If
				End If
			End If
			
			Return strSQL
			
		End Get
	End Property
	
	''' <summary>
	''' "SELECT * FROM Empresas" is 22 characters plus 7 for " WHERE ", so position 30 starts the
	''' condition.
	''' </summary>
	Public ReadOnly Property SQLSelecaoEmpresaWhere() As String
		Get
			Return Mid(SQLSelecaoEmpresa, 30)
		End Get
	End Property
	
	''' <summary>
	''' Conditions only, with no SELECT, WHERE, Empresa clause or pre-selection; the user's
	''' restriction is ANDed on when present.
	''' </summary>
	Public ReadOnly Property SQLSelecaoFuncionarios() As String
		Get
			Dim varSQL As String
			varSQL = mstrSQLSelecaoFuncs
			
			If MainShared.gUser.UsuarioTemRestricoes Then
				Dim strRestricao As String = MainShared.gUser.GetUserRestrictionsQuery
				If Len(strRestricao) > 0 Then
					varSQL = SQLAppend(varSQL, strRestricao)
				End If
			End If
			
			Return varSQL
		End Get
	End Property
	
	Public ReadOnly Property Selecao() As ESelecao
		Get
			Selecao = menmSelecao
		End Get
	End Property
	
	''' <summary>
	''' Caption shown in the combo box; any value outside the first three counts as the custom
	''' selection.
	''' </summary>
	Public ReadOnly Property SelecaoTitulo() As String
		Get
			Select Case menmSelecao
				Case ESelecao.slcTodos
					Return "Todos"
				Case ESelecao.slcEmpresaCorrente
					Return "Empresa corrente"
				Case ESelecao.slcCorrente
					Return "Funcionário corrente"
				Case Else
					Return "Seleção personalizada"
			End Select
		End Get
	End Property
	
	''' <summary>
	''' Joins two conditions with AND, returning toAppend unchanged when sql is empty: SQLAppend("",
	''' "a") gives "a" and SQLAppend("a", "b") gives "a AND b".
	''' </summary>
	Private Function SQLAppend(ByVal sql As String, ByVal toAppend As String) As String
		If Len(sql) > 0 Then
			SQLAppend = sql & " AND "
		End If
		SQLAppend = SQLAppend & toAppend
	End Function
End Class
