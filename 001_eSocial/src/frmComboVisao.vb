' Popup form that picks how the employee list is sorted and which employment statuses it shows,
' and turns that choice into SQL fragments for other code. AdmVisao stores the two choices as bit
' flags and writes them to the INI section "Visão". It builds an ORDER BY string and an activity
' filter, and shows a sort description in the toolbar combo. Load copies the stored flags onto the
' controls, and Apply reads them back, asks the navigator whether it may proceed, calls AdmVisao,
' then refreshes the lists. Init or Exibir must set the combo before AdmVisao runs.
Option Strict Off
Option Explicit On
Imports eSocial.HelperVB6WinForms

Partial Friend Class frmComboVisao

	''' <summary>
	''' Sort-key bit flags; each value doubles the last, so any mix fits one integer and tests with
	''' And.
	''' </summary>
	Enum EVisaoOrganizacao
		voEmpresa = &H1s
		voEmpresaNome = &H2s
		voDepartamento = &H4s
		voMatricula = &H8s
		voNome = &H10s
	End Enum

	''' <summary>
	''' Status bit flags; the low three bits match f.Atividade codes 1–3, and the top three pick a
	''' period for dismissed employees.
	''' </summary>
	Enum EVisaoAtividade
		vaAtivos = &H1s
		vaAfastados = &H2s
		vaDesligados = &H4s
		vaSelecao = &H8s
		vaDesligadosNoMes = &H10s
		vaDesligadosNoAno = &H20s
		vaDesligadosNoAnoAnterior = &H40s
	End Enum

	''' <summary>
	''' Shared lookup filled by Form_Initialize: slots 0–4 hold 1, 2, 4, 8 and 16. These equal both
	''' the organization bits and the first status bits, so AdmVisao and the checkbox loops index it
	''' by position. If it stays all zero, no bit ever matches.
	''' </summary>
	Private mlngFlags(4) As Integer
	''' <summary>
	''' Tells Apply that the company list must be rebuilt because the selection filter is involved.
	''' </summary>
	Private mblnRefreshSelecao As Boolean
	''' <summary>
	''' Set by AdmVisao when sorting by company name, which also makes Apply rebuild the company
	''' list.
	''' </summary>
	Private mblnRefreshEmpresa As Boolean
	Private menmOrganizacao As EVisaoOrganizacao
	Private menmAtividade As EVisaoAtividade
	Private mstrSQLOrganizacao As String
	Private mstrSQLAtividade As String

	'«««²v»
	Private chkAtividade As List(Of System.Windows.Forms.CheckBox)
	''' <summary>
	''' Radio buttons for the dismissal period; index 0 adds no period flag, and indices 1–3 map to
	''' month, year and previous year.
	''' </summary>
	Private optDesligados As List(Of System.Windows.Forms.RadioButton)
	Private optEmpresa As List(Of System.Windows.Forms.RadioButton)
	Private optFuncionario As List(Of System.Windows.Forms.RadioButton)
	'²x»»»


    Private _visaoComboBox As ToolStripComboBox

	'«««²v»
	Public Sub AdmVisao(SomenteLerINI As Boolean, Optional ByVal Organizacao As EVisaoOrganizacao = 0, Optional ByVal Atividade As EVisaoAtividade = 0)
		'²x»»»

		Dim intPos As Short
		Dim blnOK As Boolean
		Dim strDescOrganizacao As String
		Dim lngValor As Integer
		Dim strCamposFuncionarios(4) As String
		Dim strNomeCampoFuncionario(4) As String
		Dim objAdmINI As New CAdmINI

		objAdmINI.NomeArquivo = MyApp.ArquivoIni
		objAdmINI.NomeSecao = "Visão"

		strCamposFuncionarios(0) = "f.Empresa"
		strCamposFuncionarios(1) = "e.Nome,f.Empresa"
		strCamposFuncionarios(2) = "f.CodDepto"
		strCamposFuncionarios(3) = "f.Matricula"
		strCamposFuncionarios(4) = "f.Nome,f.Matricula"

		strNomeCampoFuncionario(0) = "Empresa"
		strNomeCampoFuncionario(1) = "EmpresaNome"
		strNomeCampoFuncionario(2) = "Depto"
		strNomeCampoFuncionario(3) = "Matrícula"
		strNomeCampoFuncionario(4) = "Nome"

		mstrSQLOrganizacao = vbNullString
		mstrSQLAtividade = vbNullString

		'Verifica se os valores seram recebidos por parametros ou do .ini
		If SomenteLerINI Then
			' The default of 255 fails validation, so a missing key falls back to
			' Empresa+Matrícula (1+8=9) and is then saved.
			Organizacao = objAdmINI.ObterValorLong("Organização", 255)

			blnOK = True
			' The largest valid mix is EmpresaNome+Departamento+Nome = 2+4+16 = 22. Exactly one
			' company key and exactly one employee key must be set.
			If Organizacao < 0 Or Organizacao > 22 Then blnOK = False 'Organização
			If (Organizacao And EVisaoOrganizacao.voEmpresa) <> 0 And (Organizacao And EVisaoOrganizacao.voEmpresaNome) <> 0 Then blnOK = False
			If (Organizacao And EVisaoOrganizacao.voMatricula) <> 0 And (Organizacao And EVisaoOrganizacao.voNome) <> 0 Then blnOK = False
			If Not ((Organizacao And EVisaoOrganizacao.voEmpresa) <> 0 Or (Organizacao And EVisaoOrganizacao.voEmpresaNome) <> 0) Then blnOK = False
			If Not ((Organizacao And EVisaoOrganizacao.voMatricula) <> 0 Or (Organizacao And EVisaoOrganizacao.voNome) <> 0) Then blnOK = False
			If Not blnOK Then
				Organizacao = EVisaoOrganizacao.voEmpresa + EVisaoOrganizacao.voMatricula
				SomenteLerINI = False
			End If

			Atividade = objAdmINI.ObterValorLong("Mostrar", 255)
			' Any mix of the seven bits fits in &H7F; outside that range it falls back to
			' active+on leave+dismissed (1+2+4=7).
			If Atividade < 0 Or Atividade > &H7F Then
				Atividade = EVisaoAtividade.vaAtivos + EVisaoAtividade.vaAfastados + EVisaoAtividade.vaDesligados
				SomenteLerINI = False
			End If
		End If

		menmOrganizacao = Organizacao
		menmAtividade = Atividade

		' Walks the keys in bit order and appends each set key's columns and label. For example,
		' 13 (1+4+8) gives " ORDER BY f.Empresa,f.CodDepto,f.Matricula" and "Empresa / Depto /
		' Matrícula".
		For intPos = 0 To 4
			If (Organizacao And mlngFlags(intPos)) Then
				If Len(mstrSQLOrganizacao) = 0 Then
					mstrSQLOrganizacao = " ORDER BY "
				Else
					mstrSQLOrganizacao = mstrSQLOrganizacao & ","
					strDescOrganizacao = strDescOrganizacao & " / "
				End If
				mstrSQLOrganizacao = mstrSQLOrganizacao & strCamposFuncionarios(intPos)
				strDescOrganizacao = strDescOrganizacao & strNomeCampoFuncionario(intPos)
			End If
		Next intPos

		_visaoComboBox.Text = strDescOrganizacao

		If Organizacao And EVisaoOrganizacao.voEmpresaNome Then
			mblnRefreshEmpresa = True
		End If
		' Adds an exclusion for each unchecked status, using codes 1–3. Showing only active
		' employees (1) gives "f.Atividade <> 2 AND f.Atividade <> 3", and checking all three
		' leaves the filter empty.
		For intPos = 0 To 2 'Ativos, Afastados, Desligados
			If (Atividade And mlngFlags(intPos)) = 0 Then
				If Len(mstrSQLAtividade) > 0 Then
					mstrSQLAtividade = mstrSQLAtividade & " AND "
				End If
				mstrSQLAtividade = mstrSQLAtividade & "f.Atividade <> " & CStr(intPos + 1)
			End If
		Next

		If (Atividade And EVisaoAtividade.vaDesligados) Then
			' The period applies only to rows with Atividade=3; other rows pass with True. If
			' several period bits are set, month wins over year, and year over previous year.
			If (Atividade And EVisaoAtividade.vaDesligadosNoMes) Or (Atividade And EVisaoAtividade.vaDesligadosNoAno) Or (Atividade And EVisaoAtividade.vaDesligadosNoAnoAnterior) Then
				' Parenthesizes the earlier exclusions so the added AND joins them as one group.
				If Len(mstrSQLAtividade) > 0 Then mstrSQLAtividade = "(" & mstrSQLAtividade & ") AND "
				If (Atividade And EVisaoAtividade.vaDesligadosNoMes) Then
                    mstrSQLAtividade = mstrSQLAtividade & "IIf(f.Atividade=3, (Format$(f.DataRescisao, 'yyyyMM')>='" & MyApp.Competencia.AnoMes & "'), True)"
                ElseIf (Atividade And EVisaoAtividade.vaDesligadosNoAno) Then
                    mstrSQLAtividade = mstrSQLAtividade & "IIf(f.Atividade=3, (Year(f.DataRescisao)=" & MyApp.Competencia.Ano & "), True)"
				ElseIf (Atividade And EVisaoAtividade.vaDesligadosNoAnoAnterior) Then
                    mstrSQLAtividade = mstrSQLAtividade & "IIf(f.Atividade=3, (Year(f.DataRescisao)=" & MyApp.Competencia.Ano - 1 & "), True)"
				End If
			End If
		End If
		' Wraps the filter in spaces and parentheses so callers can append it after WHERE or AND.
		If Len(mstrSQLAtividade) > 0 Then mstrSQLAtividade = " (" & mstrSQLAtividade & ") "
		If Atividade And mlngFlags(3) Then
			mblnRefreshSelecao = True
		End If

		'Grava valores no ini
		If Not SomenteLerINI Then
			objAdmINI.GravarValorLong("Organização", Organizacao)
			objAdmINI.GravarValorLong("Mostrar", Atividade)
		End If

	End Sub

	'«««²v»
	Private Sub chkAtividade_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' Only the third checkbox (dismissed) matters here; it enables or disables the period
		' radio buttons.
		Dim intIndice As Short = chkAtividade.IndexOf(eventSender)
		Select Case intIndice
			Case 2 'Desligados
				Dim blnChecked As Boolean = chkAtividade.Item(2).Checked
				For Each radBtn In optDesligados
					radBtn.Enabled = blnChecked
				Next
		End Select
	End Sub
	Private Sub cmdAjuda_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAjuda.Click
		'Não faz nada
	End Sub
	''' <summary>
	''' Rebuilds both flag sets from the controls, since only a checked option adds its bit.
	''' </summary>
	Private Sub cmdAplicar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAplicar.Click
		Dim intPos As Short
		Dim lngIndice As Integer
		Dim enmOrganizacao As EVisaoOrganizacao
		Dim enmAtividade As EVisaoAtividade
		Dim intEmpresa As Short
		Dim lngEmpresa As Integer
		Dim lngMatricula As Integer

		MyApp.SetWaitCursor()

		'Atualiza o componente de visão
		If optEmpresa(0).Checked Then
			enmOrganizacao = enmOrganizacao Or EVisaoOrganizacao.voEmpresa
		ElseIf optEmpresa(1).Checked Then
			enmOrganizacao = enmOrganizacao Or EVisaoOrganizacao.voEmpresaNome
		End If
		If chkDepartamento.Checked Then
			enmOrganizacao = enmOrganizacao Or EVisaoOrganizacao.voDepartamento
		End If
		If optFuncionario(0).Checked Then
			enmOrganizacao = enmOrganizacao Or EVisaoOrganizacao.voMatricula
		ElseIf optFuncionario(1).Checked Then
			enmOrganizacao = enmOrganizacao Or EVisaoOrganizacao.voNome
		End If

		For Each chk In chkAtividade
			If chk.Checked Then
				' Maps each checkbox to a bit through its position in mlngFlags, so the
				' control-array order must follow Ativos, Afastados, Desligados, Seleção.
				enmAtividade = enmAtividade Or mlngFlags(chkAtividade.IndexOf(chk))
			End If
		Next

		If enmAtividade And EVisaoAtividade.vaDesligados Then
			If optDesligados(1).Checked Then
				enmAtividade = enmAtividade Or EVisaoAtividade.vaDesligadosNoMes
			ElseIf optDesligados(2).Checked Then
				enmAtividade = enmAtividade Or EVisaoAtividade.vaDesligadosNoAno
			ElseIf optDesligados(3).Checked Then
				enmAtividade = enmAtividade Or EVisaoAtividade.vaDesligadosNoAnoAnterior
			End If
		End If

		' The navigator can refuse the change; the form then stays open with nothing applied.
		Dim retorno As ENavegacaoAtualizarRetorno = MyApp.nav.Atualizar(ENavegacaoAtualizar.navParticipantes, 0, 0, Nothing)
		If retorno = ENavegacaoAtualizarRetorno.navAcaoCancelada Then
			MyApp.ReleaseWaitCursor(False)
			Exit Sub
		End If

		AdmVisao(False, enmOrganizacao, enmAtividade)

		' Stores the current company and employee before the lists reload, so they can be selected
		' again afterwards.
		With MyApp.nav
			intEmpresa = .EmpresaCorrente
			lngMatricula = .MatriculaCorrente
			If mblnRefreshSelecao Or mblnRefreshEmpresa Then
				' The selection flag is cleared here when the new choice no longer includes the
				' selection status.
				If Not (enmAtividade And EVisaoAtividade.vaSelecao) <> 0 Then
					mblnRefreshSelecao = False
				End If
				' When the selection or company-name sort is involved, the company list is
				' rebuilt; otherwise only the employee list reloads.
				.Atualizar(ENavegacaoAtualizar.navRefreshListaEmpresas, 0, 0, Nothing)
				If .EmpresaCorrente <> intEmpresa Then
					.Atualizar(ENavegacaoAtualizar.navEmpresa, 0, intEmpresa, Nothing)
				End If
			Else
				.Atualizar(ENavegacaoAtualizar.navRefreshListaFuncionarios, 0, 0, Nothing)
			End If
			' The employee is restored only when the original company is current again, since the
			' same number may belong to another company.
			If .EmpresaCorrente = intEmpresa Then
				If .MatriculaCorrente <> lngMatricula Then
					.Atualizar(ENavegacaoAtualizar.navFuncionario, lngMatricula, 0, Nothing)
				End If
			End If

		End With

		Me.Close()
		MyApp.ReleaseWaitCursor(False)
	End Sub
	Private Sub cmdCancelar_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancelar.Click
		Me.Close()
    End Sub

    ''' <summary>
    ''' Closes the popup as soon as it loses focus, like a dropdown.
    ''' </summary>
    Private Sub frmComboVisao_Deactivate(eventSender As Object, eventArgs As EventArgs) Handles Me.Deactivate
        Close()
    End Sub

    '²x»»»


    '«««²v»
    Private Sub Form_Initialize()
        '²x»»»

        mlngFlags(0) = EVisaoAtividade.vaAtivos
        mlngFlags(1) = EVisaoAtividade.vaAfastados
        mlngFlags(2) = EVisaoAtividade.vaDesligados
        mlngFlags(3) = EVisaoAtividade.vaSelecao
        mlngFlags(4) = EVisaoOrganizacao.voNome

    End Sub

	'«««²v»
    Private Sub frmComboVisao_Load(eventSender As Object, eventArgs As EventArgs) Handles Me.Load
        ' Collects the numbered controls into lists by name prefix; the list order gives the index
        ' used everywhere else.
        chkAtividade = GetControlArray(Of System.Windows.Forms.CheckBox)(Me, "_chkAtividade_")
        optDesligados = GetControlArray(Of System.Windows.Forms.RadioButton)(Me, "_optDesligados_")
        optEmpresa = GetControlArray(Of System.Windows.Forms.RadioButton)(Me, "_optEmpresa_")
        optFuncionario = GetControlArray(Of System.Windows.Forms.RadioButton)(Me, "_optFuncionario_")

        '²x»»»

        'Marca os controles de acordo com as propriedades de organização e atividade
        For Each chk In chkAtividade
            ' The handler is attached before the boxes are checked below, so checking "dismissed"
            ' also enables the period radio buttons.
            AddHandler chk.CheckedChanged, AddressOf chkAtividade_CheckedChanged
        Next

        If menmOrganizacao And EVisaoOrganizacao.voEmpresa Then
            optEmpresa(0).Checked = True
        Else
            optEmpresa(1).Checked = True
        End If

        If menmOrganizacao And EVisaoOrganizacao.voDepartamento Then
            chkDepartamento.Checked = True
        End If

        If menmOrganizacao And EVisaoOrganizacao.voMatricula Then
            optFuncionario(0).Checked = True
        Else
            optFuncionario(1).Checked = True
        End If

        For Each chk In chkAtividade
            If menmAtividade And mlngFlags(chkAtividade.IndexOf(chk)) Then
                chk.Checked = True
            End If
        Next

        If (menmAtividade And EVisaoAtividade.vaDesligados) Then
            If (menmAtividade And EVisaoAtividade.vaDesligadosNoMes) Then
                optDesligados(1).Checked = True
            ElseIf menmAtividade And EVisaoAtividade.vaDesligadosNoAno Then
                optDesligados(2).Checked = True
            ElseIf menmAtividade And EVisaoAtividade.vaDesligadosNoAnoAnterior Then
                optDesligados(3).Checked = True
            End If
        End If

        ' The selection status can only be used while the selection form is in its selection mode;
        ' otherwise it is forced off.
        If frmComboSelecao.Selecao <> frmComboSelecao.ESelecao.slcSelecao Then
            chkAtividade(3).Enabled = False
            chkAtividade(3).Checked = False
        End If

        mblnRefreshSelecao = chkAtividade(3).Checked
    End Sub

    Public ReadOnly Property RefreshSelecao As Boolean
        Get
            Return mblnRefreshSelecao
        End Get
    End Property

    Public ReadOnly Property SQLOrganizacao As String
        Get
            Return mstrSQLOrganizacao
        End Get
    End Property

    Public ReadOnly Property SQLOrganizacaoFuncionarios As String
        Get
            ' Same sort without the company-name column, for queries that lack the e alias. For
            ' example, " ORDER BY e.Nome,f.Empresa,f.Matricula" becomes " ORDER BY
            ' f.Empresa,f.Matricula".
            Return Replace(mstrSQLOrganizacao, "e.Nome,", "")
        End Get
    End Property

    Public ReadOnly Property SQLAtividade As String
        Get
            Return mstrSQLAtividade
        End Get
    End Property

    Public ReadOnly Property Organizacao As EVisaoOrganizacao
        Get
            Return menmOrganizacao
        End Get
    End Property

    Public ReadOnly Property Atividade As EVisaoAtividade
        Get
            Return menmAtividade
        End Get
    End Property

    ''' <summary>
    ''' Binds the combo without showing the form, so AdmVisao can set its text at startup.
    ''' </summary>
    Public Sub Init(visaoComboBox As ToolStripComboBox)
        _visaoComboBox = visaoComboBox
    End Sub

    Public Sub Exibir(visaoComboBox As ToolStripComboBox)
        ' Acts as a toggle: a second call while the popup is open closes it.
        If _emExibicao Then
            Close()
            Return
        End If

        _visaoComboBox = visaoComboBox
        FormsShared.PosicionarJanela(_visaoComboBox.ComboBox, Me, True)
        Show()
        _emExibicao = True
    End Sub

    Private _emExibicao As Boolean

    ''' <summary>
    ''' Clears the open state on any close, including Deactivate and the buttons, so the next Exibir
    ''' shows the form again.
    ''' </summary>
    Private Sub frmComboVisao_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        _emExibicao = False
    End Sub
End Class
