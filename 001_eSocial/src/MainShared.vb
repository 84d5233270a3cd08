' Bootstraps the Windows Forms application and holds module-level state shared by the program.
' Main enables visual styles and wires the global exception handlers when no debugger is attached.
' It then runs the MDI form from MyApp and calls MyApp.Terminate once that form closes. The
' exception handlers show a message box with the error text and stack trace; if that dialog fails,
' they show a fixed message and exit, and the exit handler unhooks them. GetOrganizacaoFrom builds
' a FROM clause on the employee table and joins companies only when frmComboVisao's organization
' flags ask for it.
Option Explicit On

Module MainShared

	Public Enum ESistemasWelralix
		qiFolha
		qiRegistro
		qiPonto
		qiPontoManual
		qiBancoHoras
		qiSegSaude
		qiBeneficios
		qiTreinamento
		qiTomador

		''' <summary>
		''' [_max] takes the value of qiTomador, so qiTerceiros, qiTimeTable and qiCadastro keep
		''' numbering after it and lie above _max.
		''' </summary>
		[_max] = qiTomador

		qiTerceiros
		qiTimeTable
		qiCadastro
	End Enum


	Private Declare Function ClientToScreen Lib "user32" (ByVal hwnd As Integer, ByRef lpPoint As POINTAPI) As Integer
    Private Declare Function SystemParametersInfo Lib "user32" Alias "SystemParametersInfoA" (ByVal uAction As Integer, ByVal uParam As Integer, ByRef lpvParam As RECT, ByVal fuWinIni As Integer) As Integer
	Private Const SPI_GETWORKAREA As Short = 48 'Retorna o tamanho da área de trabalho disponível

	Private Structure POINTAPI
		Dim X As Integer
		Dim Y As Integer
	End Structure

	Public Enum ETipoSalario
		qiMensalista = 1
		qiHorista = 2
		qiHoristaVariavel = 3
		qiProLabore = 4
		qiAutonomo = 5
		qiRemVariavel = 6
		qiOutros = 7
	End Enum

	Private Structure RECT
		Dim Left As Integer
		Dim Top As Integer
		Dim Right As Integer
		Dim Bottom As Integer
	End Structure

	Public Enum EAtividade
		qiAtivo = 1
		qiAfastado
		qiDesligado
		qiRescCompl
	End Enum

	<STAThread>
	Public Sub Main()
		Application.EnableVisualStyles()
		AddHandler Application.ApplicationExit, AddressOf OnApplicationExit

		' Handlers are hooked only outside the debugger, so while debugging, exceptions reach the
		' debugger instead of the dialog.
		If Not Debugger.IsAttached Then
			' Add the event handler for handling UI thread exceptions to the event.
            AddHandler Application.ThreadException, AddressOf UiUnhandledException
            ' Set the unhandled exception mode to force all Windows Forms errors to go through our handler.
            Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
            ' Add the event handler for handling non-UI thread exceptions to the event. 
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf NonUiUnhandledException
		End If

		' Run blocks until the MDI form closes, so Terminate runs only after the main window is
		' gone.
		Application.Run(MyApp.CreateMdiFormInstance)
		MyApp.Terminate()
	End Sub

    Private Sub UiUnhandledException(ByVal sender As Object, ByVal t As System.Threading.ThreadExceptionEventArgs)
        ' Cancel is the starting value, so a failure inside the dialog never reaches the Abort
        ' check below; Retry and Ignore leave the application running.
        Dim result As DialogResult = DialogResult.Cancel
        Try
            result = ShowExceptionDialog("Erro no Windows Forms", t.Exception)
        Catch
            Try
                MessageBox.Show("Erro fatal no Windows Forms.", "Erro fatal no Windows Forms", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Stop)
            Finally
                Application.Exit()
            End Try
        End Try
        ' Exits the program when the user clicks Abort.
        If result = DialogResult.Abort Then Application.Exit()
    End Sub

    Private Function ShowExceptionDialog(ByVal title As String, ByVal e As Exception) As DialogResult
        Dim errorMsg As String = "Ocorreu um erro na aplicação:" & vbLf & vbLf
        errorMsg = errorMsg + e.Message & vbLf & vbLf & "Stack Trace:" & vbLf + e.StackTrace
        Return MessageBox.Show(errorMsg, title, MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Stop)
    End Function

    Private Sub NonUiUnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Dim result As DialogResult = DialogResult.Cancel
        Try
            ' If ExceptionObject is not an Exception, the cast throws and the Catch shows the
            ' fixed fallback message and exits.
            Dim ex As Exception = CType(e.ExceptionObject, Exception)
            result = ShowExceptionDialog("Erro não tratado", ex)
        Catch
            Try
                MessageBox.Show("Erro fatal não tratado.", "Erro fatal não tratado", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Stop)
            Finally
                Application.Exit()
            End Try
        End Try
    End Sub

    Private Sub OnApplicationExit(ByVal sender As Object, ByVal e As EventArgs)
        ' RemoveHandler on a delegate that was never added, as happens under the debugger, does
        ' nothing, so this runs the same in both cases.
        RemoveHandler Application.ThreadException, AddressOf UiUnhandledException
        RemoveHandler AppDomain.CurrentDomain.UnhandledException, AddressOf NonUiUnhandledException
        RemoveHandler Application.ApplicationExit, AddressOf OnApplicationExit
    End Sub

    Public gUser As Security
	Public gclsBancoDados As CBancoDados
    Public gclsNavegacao As CNavegacao

    Public gstrDirSistema As String
    Public gstrDirModelos As String

	Public glngProgramaEmUso As ESistemasWelralix

	Public Const gcstrEspaco As String = " "
	Public Const gVersaoMonitorPontoPosPortaria As String = "1011"

    Function GetOrganizacaoFrom(Optional ByRef SQLFrom As String = "") As String
        Dim strFrom As String

        ' Organizacao is tested bitwise against voEmpresaNome. With the flag set and SQLFrom
        ' empty, the result is " FROM Funcionarios AS f INNER JOIN Empresas AS e ON
        ' f.Empresa=e.Empresa". With the flag set and SQLFrom given, only the join is appended
        ' after SQLFrom.
        If My.Forms.frmComboVisao.Organizacao And frmComboVisao.EVisaoOrganizacao.voEmpresaNome Then
            If Len(SQLFrom) = 0 Then
                strFrom = "FROM Funcionarios AS f INNER JOIN Empresas AS e ON f.Empresa=e.Empresa"
            Else
                strFrom = " INNER JOIN Empresas AS e ON f.Empresa=e.Empresa"
            End If
        Else
            ' Without the flag and with a non-empty SQLFrom, strFrom stays Nothing, which
            ' concatenates as empty, so the result is just a space followed by SQLFrom.
            If Len(SQLFrom) = 0 Then
                strFrom = "FROM Funcionarios AS f"
            End If
        End If

        GetOrganizacaoFrom = gcstrEspaco & SQLFrom & strFrom
    End Function

End Module
