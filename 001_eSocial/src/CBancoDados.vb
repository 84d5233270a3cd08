Option Explicit On

Imports System.Windows.Forms
Imports System.IO

''' <summary>
''' Keeps track of the one database the main window has open. It picks, opens, checks, closes and
''' copies that file, and keeps the recent-files menu and the module monitor-table flags up to date.
''' The host sets it up through the write-only properties ObjetoMDI, ClasseNavegacao, MenuRecentes,
''' NomeArquivoINI and VersaoAtual, and responds to the events below.
''' </summary>
Friend Class CBancoDados
#Region " Eventos "
    ''' <summary>
    ''' Raised by ProcessarAbrindoBancoDeDados after the module-table flags have been refreshed. It
    ''' passes the recordset read from the Monitor table.
    ''' </summary>
    Public Event AbrindoBancoDeDados(ByRef monitor As IRecordset)
    ''' <summary>
    ''' Raised by FecharBancoDados only when a connection is open, just before that connection is
    ''' closed.
    ''' </summary>
    Public Event FechandoBancoDeDados()
    ''' <summary>
    ''' Raised with False when an open fails or is cancelled while no database is set (mstrNomeBD
    ''' empty). Raised with True when a database loads and none was set before.
    ''' </summary>
    Public Event AtualizarEstadoDosMenus(ByVal habilitarMenus As Boolean)
    ''' <summary>
    ''' Raised near the end of a load when no child windows were recorded for restoring and window
    ''' handling is allowed.
    ''' </summary>
    Public Event MostrarJanelasPadrao()
    ''' <summary>
    ''' Raised by VerificarVersao so a handler can create the specific converter. The handler
    ''' receives the variable ByRef.
    ''' </summary>
    Public Event CriarObjetoConvEspecifico(ByRef ConvEsp As QIBDConv.IConversorEspecifico)
#End Region

#Region " Variaveis "
    ''' <summary>
    ''' Used as the INI section name by Finalizar and AbrirBDNaInicializacao.
    ''' </summary>
    Const mcstrNomeModulo As String = "CBancoDados"
    ''' <summary>
    ''' Folder of the current database. CriarCopiaBDTemp and GetPastaBDHistoria join subfolder names
    ''' to it by plain concatenation, so those paths depend on it ending in a separator.
    ''' </summary>
    Dim mstrDiretorioBD As String
    ''' <summary>
    ''' Only the file name. When it is empty, no database is set, and many branches in
    ''' CarregaBancoDados check exactly that.
    ''' </summary>
    Dim mstrNomeBD As String
    ''' <summary>
    ''' Starting folder for the open dialog. It is updated on each load that gives a new name, and
    ''' from the most recent INI entry at startup.
    ''' </summary>
    Dim mstrUltimaPastaVisitada As String
    Dim mstrNomeArquivoINI As String
    ''' <summary>
    ''' Compared as a string with the Versao field of Monitor. Greater-than and less-than follow
    ''' numeric order only when both values have the same length.
    ''' </summary>
    Dim mstrVersaoAtual As String
    ''' <summary>
    ''' Dotted form built by the VersaoAtual setter, e.g. "1124" becomes "1.1.24".
    ''' </summary>
    Dim mstrVersaoAtualCompleta As String
    ''' <summary>
    ''' Reset to False by every AbrirBD and passed into the connection-string helper. It is exposed
    ''' through SomenteLeitura.
    ''' </summary>
    Dim mblnSomenteLeitura As Boolean

    ''' <summary>
    ''' The connection this class owns. CarregaBancoDados assigns it only after all checks pass, and
    ''' FecharBancoDados closes and clears it. Finalizar treats Nothing as "no database open".
    ''' </summary>
    Dim mdbBancoDados As AdoNetDatabase
    Dim mmdiOwner As Form
    Dim mobjMenuRecentes As ToolStripMenuItem
    ''' <summary>
    ''' Asked before a close (it can cancel) and told after an open. It is called without a null
    ''' check, so it must be assigned through ClasseNavegacao first.
    ''' </summary>
    Dim moNavegacao As CNavegacao

    'Suporte para conversão específica (balancete)
    Dim mblnPossuiConvEspecifica As Boolean
    ''' <summary>
    ''' Version and monitor-table name of the specific program, set by SetProgEspecificoInfo and
    ''' used by VerificarVersao and PrecisaConvEspecifica.
    ''' </summary>
    Dim mstrProgEspVersaoAtual As String
    Dim mstrProgEspNomeTabMonitor As String

    'Pegamos esses dados para possibilitar a recriação de tabelas avulsas na extração do banco de dados
    Dim mstrNomeTabelaMonitor(8) As String
    ''' <summary>
    ''' Indexed by MainShared.ESistemasWelralix values through the TemTabelasModulo properties, so
    ''' those values must fall in 0..8. Each slot pairs with the table name that New puts in
    ''' mstrNomeTabelaMonitor.
    ''' </summary>
    Dim mblnTemTabelasModulo(8) As Boolean
    ''' <summary>
    ''' Version text of each module monitor table found. Slots for tables that are absent are left
    ''' empty or Nothing.
    ''' </summary>
    Dim mstrVersaoTabelasModulo(8) As String
#End Region

    ''' <summary>
    ''' Used by CarregaBancoDados to bring the main window to the foreground before an open.
    ''' </summary>
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function GetSystemDirectory Lib "kernel32" Alias "GetSystemDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
    ''' <summary>
    ''' Fills the buffer with the names of users of the given database file; a negative return means
    ''' an error.
    ''' </summary>
    Private Declare Function LDBUser_GetUsers Lib "MSLDBUSR.DLL" (ByRef lpszUserBuffer() As String, ByVal lpszFilename As String, ByVal nOptions As Integer) As Short
    Private Declare Function LDBUser_GetError Lib "MSLDBUSR.DLL" (ByVal nErrorNo As Integer) As String

    ''' <summary>
    ''' Builds the text listing the database's users. Names are appended until the first empty slot.
    ''' An error return, or no names, leaves p unassigned. Example: buffer "Ana","Rui" gives CrLf,
    ''' the header line, then "- Ana" and "- Rui", each on its own line.
    ''' </summary>
    Private Function UsuariosUsandoBD(NomeBD As String) As String
        Dim astrNomesUsuarios(0 To 1) As String

        Dim p As String
        Dim i As Short
        Dim hRetorno As Short

        hRetorno = LDBUser_GetUsers(astrNomesUsuarios, NomeBD, 2)
        If hRetorno < 0 Then
            'Algum erro aconteceu
        Else
            ' An empty slot marks the end of the list, so later slots are never read.
            For i = LBound(astrNomesUsuarios) To UBound(astrNomesUsuarios)
                If Len(astrNomesUsuarios(i)) = 0 Then
                    Exit For
                End If
                p = p & vbCrLf & "- " & astrNomesUsuarios(i)
            Next
            ' The header is added only when at least one name was collected.
            If Len(p) > 0 Then p = vbCrLf & "Usuários utilizando o banco de dados:" & p
        End If
        Return p
    End Function
    ''' <summary>
    ''' Only the monitor-table names are filled here. Slots 0 and 1 share "Monitor", and slots 2 and
    ''' 3 share "PontoMonitor"; ProcessarAbrindoBancoDeDados tells 2 and 3 apart by version.
    ''' </summary>
    Public Sub New()
        'Informamos apenas o nome da tabela monitor
        mstrNomeTabelaMonitor(0) = "Monitor"
        mstrNomeTabelaMonitor(1) = "Monitor"
        mstrNomeTabelaMonitor(2) = "PontoMonitor"
        mstrNomeTabelaMonitor(3) = "PontoMonitor"
        mstrNomeTabelaMonitor(4) = "BHMonitor"
        mstrNomeTabelaMonitor(5) = "PPPMonitor"
        mstrNomeTabelaMonitor(6) = "BenMonitor"
        mstrNomeTabelaMonitor(7) = "TrMonitor"
        mstrNomeTabelaMonitor(8) = "TomMonitor"
    End Sub

    ''' <summary>
    ''' Copies the open database file to a path the user picks. The connection is closed before the
    ''' copy. Afterwards either the copy or the original is reopened, skipping the password dialog.
    ''' </summary>
    Public Sub MostrarDialogoSalvarCopiaBD()
        Dim objDialogo As CDialogosComuns
        Dim strCaminhoBD As String, strNomeBDNovo As String
        Dim r As MsgBoxResult

        objDialogo = New CDialogosComuns
        With objDialogo
            .TituloJanela = "Salvar cópia de """ & mstrNomeBD & """"
            .NomeArquivo = "Cópia de " & mstrNomeBD
            .Diretorio = mstrDiretorioBD
            .AdicionarFiltro("Banco de Dados (*.qrh)", "*.qrh", True, False)
            .AdicionarFiltro("Banco de Dados antigo (*.mdb)", "*.mdb", True, False)
            If Not .MostrarDialogo(CDialogosComuns.ETipoDialogo.etdSalvar) Then
                Exit Sub
            End If
            ' Read inside the With block so the comparison below uses the full current path.
            strCaminhoBD = CaminhoCompletoBD
            strNomeBDNovo = .CaminhoCompleto
        End With

        SetWaitCursor()
        ' Adds ".mdb" when the chosen name ends in neither ".mdb" nor ".qrh" (case-insensitive).
        ' For example, "Backup" becomes "Backup.mdb" and "x.QRH" is kept.
        If LCase(Right(strNomeBDNovo, 4)) <> ".mdb" And LCase(Right(strNomeBDNovo, 4)) <> ".qrh" Then strNomeBDNovo = strNomeBDNovo & ".mdb"
        'se não for o mesmo arquivo já aberto...
        If strNomeBDNovo <> strCaminhoBD Then
            'Se o arquivo de destino já existir...
            If ArquivoExiste(strNomeBDNovo) Then
                'se for uma das bases de dados já aberta, não poderemos continuar o backup
                If BDAindaEmUso(strNomeBDNovo) Then
                    ' Stops without copying when the destination file is reported as in use.
                    ReleaseWaitCursor(False)
                    Exit Sub
                End If
            End If
            'não foi possível fechar a base de dados.
            If Not CarregaBancoDados(EOperacoesCarregaBD.cbdFechaBD) Then
                ' The close can fail, be cancelled by navigation, or be turned into a reopen. In
                ' each case the copy is abandoned and the original stays open.
                ReleaseWaitCursor(False)
                Exit Sub
            End If

            ' Runs while the source connection is closed, so the file is not held open by this
            ' class.
            FileCopy(strCaminhoBD, strNomeBDNovo)
            ' Copies on removable drives are never opened automatically. r is forced to No so the
            ' original is reopened instead.
            If DriveType(strNomeBDNovo) = DriveTypeEnum.dtRemovable Then
                MsgBox("A cópia que acaba de ser criada não será aberta automaticamente porque ela foi criada em um disco removível.", MsgBoxStyle.Information)
                r = MsgBoxResult.No
            Else
                r = MsgBox("Você deseja abrir a cópia de banco de dados que acaba de ser criada?" & vbCrLf & "(cópia = '" & strNomeBDNovo & "')", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2)
            End If
            If r = MsgBoxResult.Yes Then
                ' Opens the copy by its full path. CarregaBancoDados splits that path into folder
                ' and name.
                CarregaBancoDados(EOperacoesCarregaBD.cbdAbreBD, strNomeBDNovo, , EOpcoesCarregaBD.cbdAbrirSemSenha)
            Else
                ' With no name given, CarregaBancoDados reopens the stored folder and name. The
                ' close did not clear them, so this reopens the original.
                CarregaBancoDados(EOperacoesCarregaBD.cbdAbreBD, , , EOpcoesCarregaBD.cbdAbrirSemSenha)
            End If
        Else
            ' Reached when the destination string equals the current full path.
            MsgBox("Não é possível salvar o banco de dados nele mesmo.", MsgBoxStyle.Information)
        End If
        ReleaseWaitCursor(False)
    End Sub

    ''' <summary>
    ''' Central routine for opening, closing and switching databases. It returns True only when the
    ''' requested operation finished; a close turned into a reopen returns False. Several branches
    ''' test Operacao as a Boolean, so any nonzero value takes the opening path. The order is:
    ''' navigation check, splitting the new path, opening and checking the new file in a local
    ''' variable, hiding child windows and closing the current file, updating names and menus,
    ''' moving the connection into the field, processing the monitor tables, then restoring windows.
    ''' </summary>
    Public Function CarregaBancoDados(Operacao As EOperacoesCarregaBD, Optional NomeNovoBD As String = "", Optional DiretorioNovoBD As String = "", Optional vlngOpcoes As EOpcoesCarregaBD = 0) As Boolean
        ' Static so the count and visibility flags survive from the call that closes to the later
        ' call that reopens. That lets windows hidden on close be shown again.
        Static mintQtdJanelasVis As Short
        Static mblnJanelasVisiveis() As Boolean
        Dim i As Short
        Dim db As AdoNetDatabase, bd As IRecordset

        Dim blnNovaVersao As Boolean
        Dim blnAdicionar As Boolean
        Dim blnMostrarCrypto As Boolean
        Dim blnNotificarMDIChild As Boolean
        Dim blnMostrarMDIChild As Boolean
        Dim strResp As String
        Dim objFormAux As Form

        ' Every operation except cbdAbreBD asks navigation first, unless cbdNaoNotificarJanelas is
        ' set. navAcaoCancelada aborts with False.
        If Operacao <> EOperacoesCarregaBD.cbdAbreBD Then
            If (vlngOpcoes And EOpcoesCarregaBD.cbdNaoNotificarJanelas) = 0 Then
                If moNavegacao.Atualizar(ENavegacaoAtualizar.navBDPrestesFechar, 0, 0, Nothing) = ENavegacaoAtualizarRetorno.navAcaoCancelada Then Exit Function
            End If
        End If

        SetWaitCursor()
        ' Any nonzero operation brings the owner window to the front when it can take focus.
        If Operacao Then
            If mmdiOwner.CanFocus Then
                SetForegroundWindow(mmdiOwner.Handle.ToInt32)
                mmdiOwner.BringToFront()
            End If
        End If
        '   Verificar se o nome novo e o diretório novo, ou o caminho completo novo
        '   foram informados.
        If Len(DiretorioNovoBD) = 0 Then
            ' Splits a full path given without a folder at its last separator. "C:\Dados\rh.qrh"
            ' gives folder "C:\Dados\" (keeping the separator) and name "rh.qrh".
            ' InicioNomeArquivo never returns less than 1, so a name with no separator gets an
            ' empty folder.
            If Len(NomeNovoBD) > 0 Then
                i = InicioNomeArquivo(NomeNovoBD)
                If i > 0 Then
                    DiretorioNovoBD = Left(NomeNovoBD, (i - 1))
                    NomeNovoBD = Mid(NomeNovoBD, i)
                End If
            End If
        End If

        '   Verificar se devemos ou não fechar a base de dados
        If Operacao = EOperacoesCarregaBD.cbdAbreBD Then
            ' A named cbdAbreBD sets blnMostrarCrypto unless cbdAbrirSemSenha is given. It then
            ' goes through the same password and version checks as cbdCompleto.
            If Len(NomeNovoBD) > 0 Then
                If (vlngOpcoes And EOpcoesCarregaBD.cbdAbrirSemSenha) = 0 Then
                    blnMostrarCrypto = True
                End If
            Else
                'Somente verificar se realmente está aberto se for uma nova base de dados:
                If Len(mstrNomeBD) = 0 Then
                    ' A reopen with no new name and no stored name has nothing to open.
                    ReleaseWaitCursor(False)
                    Exit Function
                End If
            End If
        End If

        '   Verificar se devemos ou não adicionar nos "Recentes"
        If Operacao Then
            If Len(NomeNovoBD) > 0 Then
                ' Recents are updated only when the folder or name actually changes and
                ' cbdNaoAdicionarEmRecentes is clear.
                If mstrDiretorioBD <> DiretorioNovoBD Or mstrNomeBD <> NomeNovoBD Then
                    If (vlngOpcoes And EOpcoesCarregaBD.cbdNaoAdicionarEmRecentes) = 0 Then
                        blnAdicionar = True
                    End If
                End If
            End If
        End If

        If Operacao = EOperacoesCarregaBD.cbdCompleto Or blnMostrarCrypto Then
            ' The new file opens into the local db. The current mdbBancoDados stays untouched
            ' until every check passes.
            If Not AbrirBD(db, NormalizarPath(DiretorioNovoBD) & NomeNovoBD, False) Then
                ReleaseWaitCursor(False)
                Exit Function
            End If
            bd = db.ExecuteReader("SELECT * FROM Monitor")
            ' String comparison against "1124" decides the order of checks. Files at or above it
            ' get the password dialog before the version check. Older files must first answer the
            ' manager-password prompt and get the normal password dialog after the version check.
            blnNovaVersao = bd.FieldVal("Versao") >= "1124"
            ReleaseWaitCursor(False)
            If blnNovaVersao Then
                If Not SolicitarSenha(db, bd, NormalizarPath(DiretorioNovoBD) & NomeNovoBD) Then
                    ReleaseWaitCursor(False)
                    Exit Function
                End If
            Else
                strResp = InputBox("O banco de dados '" & NomeNovoBD & "' precisa ser convertido." & vbCrLf & _
                    vbCrLf & _
                    "Para convertê-lo agora, informe a Senha Gerencial do banco de dados:")
                ' The answer is compared with the SenhaGer field, ignoring case.
                If UCase(strResp) <> UCase(bd.FieldVal("SenhaGer")) And Not (strResp = "@@" And System.Diagnostics.Debugger.IsAttached) Then
                    ' An empty answer, such as from Cancel, closes silently. Only a non-empty
                    ' wrong answer shows a message.
                    If Len(strResp) > 0 Then
                        MsgBox("Senha inválida.", MsgBoxStyle.Exclamation)
                    End If
                    bd.CloseRecordset()
                    db.CloseDatabase()
                    ReleaseWaitCursor(False)
                    Exit Function
                End If
            End If

            '   Verificar versões
            If Not VerificarVersao(db, bd, NormalizarPath(DiretorioNovoBD) & NomeNovoBD) Then
                'a funcao verificar versão é responsável por dar a mensagem apropriada
                'para cada caso

                'fechar tudo o que foi aberto e adaptar as variáveis globais
                If Not db Is Nothing Then db.CloseDatabase()

                ' Menus are disabled only when no earlier database is set. A failed switch leaves
                ' the current one active.
                If Len(mstrNomeBD) = 0 Then
                    RaiseEvent AtualizarEstadoDosMenus(False)
                End If

                ReleaseWaitCursor(False)
                Exit Function
            End If

            ' Older files get the normal password dialog only after passing the version check.
            If Not blnNovaVersao Then
                If Not SolicitarSenha(db, bd, NormalizarPath(DiretorioNovoBD) & NomeNovoBD) Then
                    ReleaseWaitCursor(False)
                    Exit Function
                End If
            End If

            ' The wait cursor was released for the dialogs and is restored for the rest of the
            ' load.
            SetWaitCursor()
        End If

        '   Verificar se devemos ou não notificar janelas MDI Children
        If Operacao <> EOperacoesCarregaBD.cbdAbreBD Then
            ' Child windows are handled, and the connection closed, only when a database is
            ' currently set.
            If Len(mstrNomeBD) > 0 Then
                ' Because of Or, this block runs unless both cbdNaoNotificarJanelas and
                ' cbdNaoMexerNasJanelas are set.
                If ((vlngOpcoes And EOpcoesCarregaBD.cbdNaoNotificarJanelas) = 0) Or ((vlngOpcoes And EOpcoesCarregaBD.cbdNaoMexerNasJanelas) = 0) Then
                    If Application.OpenForms.Count > 1 Then
                        'O primeiro é sempre a janela mãe propriamente dita, coisa que não iremos notificar
                        ReDim mblnJanelasVisiveis(0 To Application.OpenForms.Count - 2)
                        mintQtdJanelasVis = 0
                        For Each objFormAux In Application.OpenForms
                            If Not TypeOf objFormAux Is Form Then
                                If (vlngOpcoes And EOpcoesCarregaBD.cbdNaoNotificarJanelas) = 0 Then
                                    If TypeOf objFormAux Is IBounded Then
                                        With DirectCast(objFormAux, IBounded)
                                            .UnBound()
                                        End With
                                    End If
                                End If
                                If (vlngOpcoes And EOpcoesCarregaBD.cbdNaoMexerNasJanelas) = 0 Then
                                    If objFormAux.Visible Then
                                        ' Visibility is recorded by position in the open-forms
                                        ' list. The restore loop later reads the same positions.
                                        mblnJanelasVisiveis(mintQtdJanelasVis) = True
                                        objFormAux.Hide()
                                    End If
                                End If
                                mintQtdJanelasVis = mintQtdJanelasVis + 1
                            End If
                        Next
                    End If
                End If

                'Vamos fechar o BD primeiramente...
                FecharBancoDados()

                'Provisoriamente, a verificação do direito de backup será feita aqui
                If Operacao = EOperacoesCarregaBD.cbdFechaBD Then
                    ' cbdNaoVerificarExclusividade skips the in-use check.
                    If (vlngOpcoes And EOpcoesCarregaBD.cbdNaoVerificarExclusividade) = 0 Then
                        ' If the file is still in use after the close, the rest of the routine
                        ' runs as a reopen. blnMostrarMDIChild then makes the routine return
                        ' False.
                        If BDAindaEmUso() Then
                            blnMostrarMDIChild = True
                            Operacao = EOperacoesCarregaBD.cbdAbreBD
                            'O restante desta função será executado como Abrindo BD
                        End If
                    End If
                End If
            End If
        End If

        'Atualizar BD Geral
        If Operacao Then
            'Somente atualizar se for uma nova base de dados
            If Len(mstrNomeBD) = 0 Then
                'Temos um novo banco aberto... executar a procedure de Menus disponíveis
                RaiseEvent AtualizarEstadoDosMenus(True)
            End If
        Else
            ' The stored folder and name are cleared only with cbdFecharDefinitivamente. Otherwise
            ' they are kept so a later cbdAbreBD with no name reopens the same file.
            If (vlngOpcoes And EOpcoesCarregaBD.cbdFecharDefinitivamente) Then
                'a nova BD é null, ou seja, não existe BD definida.
                mstrDiretorioBD = Nothing
                mstrNomeBD = Nothing

                'Não temos nenhum banco aberto... executar a procedure de Menus disponíveis
                RaiseEvent AtualizarEstadoDosMenus(False)
            End If
        End If

        '   Evento de fechamento - se chegou até aqui, já fechou...
        If Operacao = EOperacoesCarregaBD.cbdFechaBD Then
            ' The close is complete at this point.
            ReleaseWaitCursor(False)
            CarregaBancoDados = True
            Exit Function
        End If

        ' The stored path changes only when a new name was given, and only after the old
        ' connection has been closed.
        If Len(NomeNovoBD) > 0 Then
            '   Mudar variáveis globais
            mstrDiretorioBD = DiretorioNovoBD
            mstrNomeBD = NomeNovoBD
            mstrUltimaPastaVisitada = mstrDiretorioBD
        End If

        If Operacao = EOperacoesCarregaBD.cbdCompleto Or blnMostrarCrypto Then
            ' The checked connection now belongs to the field. The local variable is cleared so it
            ' no longer refers to it.
            mdbBancoDados = db
            db = Nothing
        Else
            If Len(mstrNomeBD) = 0 Then
                ReleaseWaitCursor(False)
                Exit Function
            End If
            ' The cbdAbrirExclusivo bit becomes the exclusive flag; any nonzero result converts to
            ' True.
            If Not AbrirBD(mdbBancoDados, NormalizarPath(mstrDiretorioBD) & mstrNomeBD, (vlngOpcoes And EOpcoesCarregaBD.cbdAbrirExclusivo)) Then
                ReleaseWaitCursor(False)
                Exit Function
            End If
            ' Reads Monitor in this branch too, so ProcessarAbrindoBancoDeDados always gets the
            ' same kind of recordset.
            bd = mdbBancoDados.ExecuteReader("SELECT * FROM Monitor")
        End If

        'notificar que está aberto
        '- Verificar se existem tabelas específicas
        ProcessarAbrindoBancoDeDados(bd)

        If blnAdicionar Then
            'Gravação dos arquivos recentes
            Dim OCR As CRecentes
            OCR = New CRecentes
            ' Adds the new full path to the recent-files list kept in the INI file and the menu.
            OCR.Execute(mstrNomeArquivoINI, mobjMenuRecentes, NormalizarPath(mstrDiretorioBD) & mstrNomeBD, 9)
            OCR = Nothing
        End If
        If (vlngOpcoes And EOpcoesCarregaBD.cbdNaoNotificarJanelas) = 0 Or (vlngOpcoes And EOpcoesCarregaBD.cbdNaoMexerNasJanelas) = 0 Then
            If mintQtdJanelasVis > 0 Then
                ' Forms are visited from index 1, skipping the main window, to match how they were
                ' recorded. This relies on the open-forms order being unchanged since the close.
                For i = 1 To mintQtdJanelasVis
                    objFormAux = Application.OpenForms.Item(i)
                    If (vlngOpcoes And EOpcoesCarregaBD.cbdNaoNotificarJanelas) = 0 Then
                        If TypeOf objFormAux Is IBounded Then
                            With DirectCast(objFormAux, IBounded)
                                .ReBind()
                            End With
                        End If
                    End If
                    If (vlngOpcoes And EOpcoesCarregaBD.cbdNaoMexerNasJanelas) = 0 Then
                        If mblnJanelasVisiveis(i - 1) Then
                            objFormAux.Show()
                        End If
                    End If
                    objFormAux = Nothing
                Next
                ' Clears the static state so a later load cannot restore windows that were already
                ' restored.
                mintQtdJanelasVis = 0
                mblnJanelasVisiveis = Nothing
            Else
                ' When no windows were recorded, the default windows are requested through
                ' MostrarJanelasPadrao, unless cbdNaoMexerNasJanelas is set.
                If (vlngOpcoes And EOpcoesCarregaBD.cbdNaoMexerNasJanelas) = 0 Then
                    blnNotificarMDIChild = True
                End If
            End If
            If (vlngOpcoes And EOpcoesCarregaBD.cbdNaoNotificarJanelas) = 0 Then
                moNavegacao.Atualizar(ENavegacaoAtualizar.navBDAberto, 0, 0, Nothing)
            End If
            If blnNotificarMDIChild Then
                'Notificar as MDI Childs propriamente ditas
                RaiseEvent MostrarJanelasPadrao()
            End If
        End If

        ReleaseWaitCursor(False)

        ' False when a close was turned into a reopen, so callers such as
        ' MostrarDialogoSalvarCopiaBD stop.
        If Not blnMostrarMDIChild Then CarregaBancoDados = True
    End Function

    Private Function BDAindaEmUso(Optional NomeBD As String = "") As Boolean
    End Function

    ''' <summary>
    ''' Returns True only when Versao equals mstrVersaoAtual exactly and no specific conversion is
    ''' needed. In every other case it closes the recordset and the database and sets both to
    ''' Nothing through ByRef, so the caller must check db for Nothing. It then shows one message:
    ''' database newer, specific part newer, or conversion needed. All comparisons are string
    ''' comparisons.
    ''' </summary>
    Private Function VerificarVersao(ByRef db As AdoNetDatabase, ByRef monitor As IRecordset, ByRef nomeBD As String) As Boolean
        Dim strVersaoBD As String
        Dim objConv As QIBDConv.CConversao
        Dim objConvEsp As QIBDConv.IConversorEspecifico

        Dim strVersaoProgEsp As String
        Dim blnNecessitaConvProgEsp As Boolean

        If mblnPossuiConvEspecifica Then
            ' A missing specific monitor table also counts as needing conversion. In that case
            ' strVersaoProgEsp stays empty.
            If PrecisaConvEspecifica(db, strVersaoProgEsp) Then
                RaiseEvent CriarObjetoConvEspecifico(objConvEsp)
                blnNecessitaConvProgEsp = True
            End If
        End If

        strVersaoBD = monitor.FieldVal("Versao")
        If strVersaoBD = mstrVersaoAtual And Not blnNecessitaConvProgEsp Then
            'Está OK
            VerificarVersao = True
        Else
            ' Closed here because every non-OK branch ends with False.
            monitor.CloseRecordset()
            db.CloseDatabase()
            monitor = Nothing
            db = Nothing
            If strVersaoBD > mstrVersaoAtual Then
                MsgBox("Versão do banco de dados maior do que versão atual." & vbCrLf & "Não é possível abrir o banco de dados:" & vbCrLf & _
                    "'" & nomeBD & "'" & vbCrLf & vbCrLf & _
                    "Versão do banco de dados: " & strVersaoBD & vbCrLf & _
                    "Versão necessária de banco de dados: " & mstrVersaoAtual, MsgBoxStyle.Exclamation)
                VerificarVersao = False
            ElseIf blnNecessitaConvProgEsp And strVersaoProgEsp > mstrProgEspVersaoAtual Then
                MsgBox("Versão do banco de dados específico maior do que versão atual." & vbCrLf & "Não é possível abrir o banco de dados:" & vbCrLf & _
                    "'" & nomeBD & "'" & vbCrLf & vbCrLf & _
                    "Versão do banco de dados específico: " & strVersaoProgEsp & vbCrLf & _
                    "Versão necessária de banco de dados específico: " & mstrProgEspVersaoAtual, MsgBoxStyle.Exclamation)
                VerificarVersao = False
            Else
                If (strVersaoBD < mstrVersaoAtual) Or blnNecessitaConvProgEsp Then
                    MsgBox(String.Format("O banco de dados selecionado ({0}) precisa ser convertido por outro módulo WelralixRH.", nomeBD), MsgBoxStyle.Exclamation)
                    VerificarVersao = False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Does nothing when no connection is open. Otherwise it raises FechandoBancoDeDados while the
    ''' connection is still usable, then closes and clears it.
    ''' </summary>
    Private Sub FecharBancoDados()
        If Not mdbBancoDados Is Nothing Then
            RaiseEvent FechandoBancoDeDados()
            mdbBancoDados.CloseDatabase()
            mdbBancoDados = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Starts in the last visited folder, or the application folder. Confirming runs a full load of
    ''' the chosen name and folder. Cancelling while no database is set disables the menus.
    ''' </summary>
    Public Sub MostrarDialogoAbrirBD()
        If Not mmdiOwner.CanFocus Then mmdiOwner.Show()
        Dim CDC As CDialogosComuns
        CDC = New CDialogosComuns
        With CDC
            .TituloJanela = "Abrindo banco de dados..."
            .NomeArquivo = mstrNomeBD
            If Len(mstrUltimaPastaVisitada) > 0 Then
                .Diretorio = mstrUltimaPastaVisitada
            Else
                .Diretorio = My.Application.Info.DirectoryPath
            End If
            .AdicionarFiltro("Banco de Dados (*.qrh)", "*.qrh", True, False)
            .AdicionarFiltro("Banco de Dados antigo (*.mdb)", "*.mdb", True, False)
            If .MostrarDialogo(CDialogosComuns.ETipoDialogo.etdAbrir) Then
                CarregaBancoDados(EOperacoesCarregaBD.cbdCompleto, .NomeArquivo, .Diretorio)
            Else
                If Len(mstrNomeBD) = 0 Then
                    RaiseEvent AtualizarEstadoDosMenus(False)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Refreshes the recent-files menu from the INI file and treats the returned path as the file
    ''' to open at startup. If auto-open is blocked, the window is shown with menus disabled. With
    ''' no recent entry, the new-database wizard runs. An existing file gets a full load without
    ''' being re-added to recents. A missing file lets the user choose another.
    ''' </summary>
    Public Sub CarregaBDPeloINI(Optional ByVal SomenteListarRecentes As Boolean = False)
        Dim strNome As String
        Dim OCR As CRecentes
        OCR = New CRecentes
        strNome = OCR.Execute(mstrNomeArquivoINI, mobjMenuRecentes, "", 9)
        OCR = Nothing
        If SomenteListarRecentes Then Exit Sub

        ' The last visited folder comes from the recent entry even when auto-open is blocked.
        If Len(strNome) > 0 Then mstrUltimaPastaVisitada = GetFolderPart(strNome)

        If Not AbrirBDNaInicializacao() Then
            mmdiOwner.Show()
            RaiseEvent AtualizarEstadoDosMenus(False)
        ElseIf Len(strNome) = 0 Then
            MostrarAssistenteNovoBD()
        ElseIf ArquivoExiste(strNome) Then
            If Not CarregaBancoDados(EOperacoesCarregaBD.cbdCompleto, strNome, "", EOpcoesCarregaBD.cbdNaoAdicionarEmRecentes) Then
                mmdiOwner.Show()
                RaiseEvent AtualizarEstadoDosMenus(False)
            End If
        Else
            BDNaoDisponivel(strNome, True)
        End If
    End Sub

    ''' <summary>
    ''' Returns the 1-based position just after the last separator. "C:\a\b.mdb" gives 6. A path
    ''' with no separator gives 1, so the whole string is the name.
    ''' </summary>
    Private Function InicioNomeArquivo(ByRef rstrCaminhoCompleto As String) As Short
        Dim i As Short
        i = InStrRev(rstrCaminhoCompleto, Path.DirectorySeparatorChar)
        Return i + 1
    End Function

    Public Sub ProcessaRecentes(ByVal menuDropDownItem As ToolStripItem)
        Dim strBDEscolhido As String

        SetWaitCursor()
        ' Drops the first three characters of the menu item text before treating the rest as a
        ' path.
        strBDEscolhido = Mid(menuDropDownItem.Text, 4)
        'Necessario para impedir que a função ArquivoExiste falhe com o &
        strBDEscolhido = HandleAmpersand(strBDEscolhido, False)
        If ArquivoExiste(strBDEscolhido) Then
            CarregaBancoDados(EOperacoesCarregaBD.cbdCompleto, strBDEscolhido)
        Else
            BDNaoDisponivel(strBDEscolhido, False)
        End If
        ReleaseWaitCursor(False)
    End Sub

    ''' <summary>
    ''' Records whether a database was open so the next startup auto-opens only in that case. Then
    ''' it closes the connection.
    ''' </summary>
    Public Sub Finalizar()
        Dim oIni As CAdmINI
        oIni = New CAdmINI
        oIni.NomeArquivo = mstrNomeArquivoINI
        oIni.NomeSecao = mcstrNomeModulo
        If mdbBancoDados Is Nothing Then
            oIni.GravarValorLong("NaoAbrirNaInicializacao", 1)
        Else
            oIni.GravarValorLong("NaoAbrirNaInicializacao", 0)
        End If
        FecharBancoDados()
    End Sub

    ''' <summary>
    ''' Only an existing ".mdb" path is handled. The recents menu is listed first so the load can
    ''' add to it. Returns True once the file exists, even if the load then fails.
    ''' </summary>
    Public Function ProcessaLinhaDeComando(ByRef LinhaDeComando As String) As Boolean
        If Len(LinhaDeComando) = 0 Then Exit Function

        If LCase(Right(LinhaDeComando, 4)) = ".mdb" Then
            If ArquivoExiste(LinhaDeComando) Then
                ProcessaLinhaDeComando = True
                CarregaBDPeloINI(True)
                CarregaBancoDados(EOperacoesCarregaBD.cbdCompleto, LinhaDeComando)
            End If
        End If

    End Function

    Public Sub ProcessarDragDrop(ByVal e As DragEventArgs)
        Dim strNomeArquivo As String
        ' Drops are ignored while the owner window is disabled.
        If Not mmdiOwner.Enabled Then Exit Sub
        strNomeArquivo = VerificarDrag(e)
        If ArquivoExiste(strNomeArquivo) Then
            CarregaBancoDados(EOperacoesCarregaBD.cbdCompleto, strNomeArquivo)
        End If
    End Sub
    Public Sub ProcessarDragEnter(ByVal e As DragEventArgs)
        ' The drop effect is set only when the data holds at least one ".mdb" file.
        If Not mmdiOwner.Enabled Then Exit Sub
        If Len(VerificarDrag(e)) > 0 Then
            e.Effect = DragDropEffects.All
        End If
    End Sub
    ''' <summary>
    ''' Returns the first dropped path ending in ".mdb", ignoring case, or an empty string. When
    ''' nothing matches, the loop leaves i equal to files.Length.
    ''' </summary>
    Private Function VerificarDrag(ByVal e As DragEventArgs) As String
        'não é arquivo(s), retorne nada
        If Not e.Data.GetDataPresent(DataFormats.FileDrop) Then Return String.Empty
        Dim files() As String = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

        'Procurar o primeiro arquivo .mdb
        Dim i As Integer
        For i = 0 To files.Length - 1
            If files(i).Substring(files(i).Length - 4).ToLower = ".mdb" Then Exit For
        Next

        'Não encontrei nenhum, então saia
        If Not i < files.Length Then Return String.Empty

        'Retornar o primeiro arquivo .mdb
        Return files(i)
    End Function

    ''' <summary>
    ''' With EscolherOutro, Yes goes back to the open dialog. No shows the window and disables the
    ''' menus. Without it, only an information message is shown.
    ''' </summary>
    Private Sub BDNaoDisponivel(ByRef NomeBD As String, ByVal EscolherOutro As Boolean)
        Dim strMsg As String, r As MsgBoxResult
        strMsg = "O banco de dados '" & NomeBD & "' não existe ou não está disponível no momento."
        If EscolherOutro Then
            r = MsgBox(strMsg & vbCrLf & "Deseja escolher outro banco de dados?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo)
            If r = MsgBoxResult.Yes Then
                MostrarDialogoAbrirBD()
            Else
                mmdiOwner.Show()
                RaiseEvent AtualizarEstadoDosMenus(False)
            End If
        Else
            MsgBox(strMsg, MsgBoxStyle.Information)
        End If
    End Sub

    Private Function RepararBD(ByVal NomeBD As String) As Boolean
    End Function

    ''' <summary>
    ''' Creates a new connection in the ByRef argument and returns True once OpenDatabase returns.
    ''' The global gUser, when set, is given the connection.
    ''' </summary>
    Private Function AbrirBD(ByRef db As AdoNetDatabase, ByRef nomeBd As String, ByVal exclusivo As Boolean) As Boolean
        mblnSomenteLeitura = False
        db = New AdoNetDatabase
        db.OpenDatabase(DbHelper.JetConnStr(nomeBd, exclusivo, mblnSomenteLeitura))
        If gUser IsNot Nothing Then gUser.ConectarBD(db)
        Return True
    End Function

    Public Function CompactarBD(Optional AbrirBDNoFinal As Boolean = True) As Boolean
    End Function

    ''' <summary>
    ''' Copies the current file to "&lt;folder&gt;Temp\&lt;name without
    ''' extension&gt;_AntesCompactacao.mdb". For example, "rh.qrh" becomes
    ''' "Temp\rh_AntesCompactacao.mdb". Any earlier copy is deleted first. Returns False if the
    ''' folder cannot be ensured or the old copy cannot be deleted.
    ''' </summary>
    Private Function CriarCopiaBDTemp() As Boolean
        Dim intPonto As Integer
        Dim strPastaTemp As String, strNomeBDSemExtensao As String
        Dim strNomeSugerido As String

        strPastaTemp = mstrDiretorioBD & "Temp\"
        If Not VerificarPasta(strPastaTemp) Then Exit Function
        intPonto = InStrRev(mstrNomeBD, ".")
        If intPonto > 0 Then
            strNomeBDSemExtensao = Left(mstrNomeBD, intPonto - 1)
        Else
            strNomeBDSemExtensao = mstrNomeBD
        End If
        strNomeSugerido = strPastaTemp & strNomeBDSemExtensao & "_AntesCompactacao.mdb"
        If Not ExcluirArquivo(strNomeSugerido) Then
            MsgBox("Não foi possível excluir o arquivo '" & strNomeSugerido & "'.", MsgBoxStyle.Exclamation)
            Exit Function
        End If
        FileCopy(CaminhoCompletoBD, strNomeSugerido)
        CriarCopiaBDTemp = True
    End Function

    ''' <summary>
    ''' Replaces everything after the last dot with Extensao. "rh.qrh" gives "rh.bak", and "rh"
    ''' gives "rh.bak". By default any existing file with that name is deleted first.
    ''' </summary>
    Public Function NomeDeBackup(ByRef NomeBD As String, Optional ByVal Extensao As String = "bak", _
            Optional ByVal ExcluirArquivoBackup As Boolean = True) As String
        Dim s As String, i As Integer
        i = InStrRev(NomeBD, ".")
        If i > 0 Then
            s = Left(NomeBD, i) & Extensao
        Else
            s = NomeBD & "." & Extensao
        End If
        If ExcluirArquivoBackup Then
            ExcluirArquivo(s)
        End If
        Return s
    End Function

    Private Function AbrirBDNaInicializacao() As Boolean
        Dim blnNaoAbrir As Boolean
        Dim oINI As CAdmINI
        oINI = New CAdmINI
        oINI.NomeArquivo = mstrNomeArquivoINI
        oINI.NomeSecao = mcstrNomeModulo
        ' The Dev key is read first. A nonzero value in either key converts to True and blocks
        ' auto-open.
        blnNaoAbrir = oINI.ObterValorLong("DevNaoAbrirNaInicializacao", 0)
        If Not blnNaoAbrir Then blnNaoAbrir = oINI.ObterValorLong("NaoAbrirNaInicializacao", 0)
        Return Not blnNaoAbrir
    End Function

    ''' <summary>
    ''' Delegates to the default instance of frmSenhaEntrada. On failure it closes the passed
    ''' connection, and disables the menus when no database was set before.
    ''' </summary>
    Private Function SolicitarSenha(ByVal db As AdoNetDatabase, ByVal monitor As IRecordset, ByRef nomeBd As String) As Boolean
        With frmSenhaEntrada
            SolicitarSenha = .VerificaSenha(mmdiOwner, db, monitor, nomeBd)
            If Not SolicitarSenha Then
                db.CloseDatabase()
                If Len(mstrNomeBD) = 0 Then
                    RaiseEvent AtualizarEstadoDosMenus(False)
                End If
            End If
        End With
    End Function

    ''' <summary>
    ''' Turns on the specific-conversion checks that VerificarVersao runs on every later open.
    ''' </summary>
    Public Sub SetProgEspecificoInfo(ByRef VersaoAtual As String, ByRef NomeTabelaMonitor As String)
        mblnPossuiConvEspecifica = True
        mstrProgEspVersaoAtual = VersaoAtual
        mstrProgEspNomeTabMonitor = NomeTabelaMonitor
    End Sub

    ''' <summary>
    ''' On Error Resume Next turns a failed query, such as a missing table, into Err.Number &lt;&gt;
    ''' 0 and so True. With no rows, ProgEspVersao keeps its incoming value before the comparison.
    ''' </summary>
    Private Function PrecisaConvEspecifica(ByVal db As AdoNetDatabase, Optional ByRef ProgEspVersao As String = "") As Boolean
        On Error Resume Next
        Dim rstMonitor As IRecordset
        rstMonitor = db.ExecuteReader("SELECT Versao FROM " & mstrProgEspNomeTabMonitor)
        If Err.Number <> 0 Then
            PrecisaConvEspecifica = True
        Else
            If Not rstMonitor.EOF Then
                ProgEspVersao = rstMonitor.FieldVal("Versao")
            End If
            'Retorne True se a versão for diferente
            If ProgEspVersao <> mstrProgEspVersaoAtual Then PrecisaConvEspecifica = True
        End If
    End Function

    ''' <summary>
    ''' Slots 0 and 1 take the main Monitor version. A PontoMonitor version below "1011" (string
    ''' comparison) moves to slot 3: for example "1005" makes slot 3 True with "1005" and slot 2
    ''' False, while "1020" stays in slot 2. Slots 4 to 8 are checked table by table, and listeners
    ''' are told only after that.
    ''' </summary>
    Private Sub ProcessarAbrindoBancoDeDados(ByVal monitor As IRecordset)
        'Preenchemos as informações de StbMain e PontoMonitor
        mblnTemTabelasModulo(0) = True
        mstrVersaoTabelasModulo(0) = monitor.FieldVal("Versao")
        mblnTemTabelasModulo(1) = True
        mstrVersaoTabelasModulo(1) = monitor.FieldVal("Versao")
        mblnTemTabelasModulo(2) = MonitorEspecificoExiste(mstrNomeTabelaMonitor(2), mstrVersaoTabelasModulo(2))
        'Como temos alguns casos específicos em que Versao = NULL...
        If mblnTemTabelasModulo(2) Then
            mblnTemTabelasModulo(3) = mstrVersaoTabelasModulo(2) < "1011"
        Else
            mblnTemTabelasModulo(3) = False
        End If
        If mblnTemTabelasModulo(3) Then
            mstrVersaoTabelasModulo(3) = mstrVersaoTabelasModulo(2)
            mstrVersaoTabelasModulo(2) = Nothing
            mblnTemTabelasModulo(2) = False
        Else
            mstrVersaoTabelasModulo(3) = Nothing
        End If

        Dim i As Integer
        For i = 4 To 8
            mblnTemTabelasModulo(i) = MonitorEspecificoExiste(mstrNomeTabelaMonitor(i), mstrVersaoTabelasModulo(i))
        Next

        RaiseEvent AbrindoBancoDeDados(monitor)

    End Sub

    ''' <summary>
    ''' Queries mdbBancoDados, so it is valid only after the field has been assigned. Any exception,
    ''' or a Nothing result, counts as absent. The version is cleared at entry, so a False result
    ''' leaves it empty.
    ''' </summary>
    Public Function MonitorEspecificoExiste(ByRef NomeTabelaMonitor As String, Optional ByRef VersaoMonitor As String = "") As Boolean
        VersaoMonitor = String.Empty
        Dim objRetorno As Object
        Try
            objRetorno = mdbBancoDados.ExecuteScalar("SELECT Versao FROM " & NomeTabelaMonitor)
        Catch ex As Exception
            'Erro muito provável: tabela não existe
            Return False
        End Try
        If objRetorno Is Nothing Then Return False
        VersaoMonitor = objRetorno.ToString
        Return True
    End Function

    ''' <summary>
    ''' Makes sure "&lt;folder&gt;Historia\&lt;Ano&gt;\" exists, creating each level in turn. Pasta
    ''' is set only when both levels succeed; with no database set it returns False at once.
    ''' </summary>
    Public Function GetPastaBDHistoria(ByVal Ano As Short, ByRef Pasta As String) As Boolean
        If Len(mstrDiretorioBD) = 0 Then Exit Function
        Dim s As String
        s = mstrDiretorioBD & "Historia\"
        If Not VerificarPasta(s) Then Exit Function
        s = s & Ano & "\"
        If Not VerificarPasta(s) Then Exit Function
        Pasta = s
        Return True
    End Function

    ''' <summary>
    ''' Shows the owner window if needed and disables the menus while no database is set.
    ''' </summary>
    Public Sub MostrarAssistenteNovoBD()
        If Not mmdiOwner.CanFocus Then mmdiOwner.Show()
        Dim CNBD As QIAssistNovoBD.AssistNovoBD
        'Se não houver banco de dados aberto, os menus ficam desabilitados
        If Len(mstrNomeBD) = 0 Then
            RaiseEvent AtualizarEstadoDosMenus(False)
        End If
        CNBD = Nothing
    End Sub

#Region " Properties "
    Public ReadOnly Property DiretorioBD() As String
        Get
            Return mstrDiretorioBD
        End Get
    End Property
    Public ReadOnly Property NomeBD() As String
        Get
            Return mstrNomeBD
        End Get
    End Property
    Public ReadOnly Property CaminhoCompletoBD() As String
        Get
            ' Path.Combine adds a separator only when the folder lacks one.
            Return Path.Combine(mstrDiretorioBD, mstrNomeBD)
        End Get
    End Property

    Public WriteOnly Property NomeArquivoINI() As String
        Set(ByVal Value As String)
            mstrNomeArquivoINI = Value
        End Set
    End Property

    Public ReadOnly Property BancoDados() As AdoNetDatabase
        Get
            Return mdbBancoDados
        End Get
    End Property
    Public WriteOnly Property MenuRecentes() As Object
        Set(ByVal Value As Object)
            ' A value that is not a ToolStripMenuItem throws here.
            mobjMenuRecentes = CType(Value, ToolStripMenuItem)
        End Set
    End Property
    Public WriteOnly Property ObjetoMDI() As Form
        Set(ByVal Value As Form)
            mmdiOwner = Value
        End Set
    End Property

    Public WriteOnly Property ClasseNavegacao() As CNavegacao
        Set(ByVal Value As CNavegacao)
            moNavegacao = Value
        End Set
    End Property
    Public Property VersaoAtual() As String
        Get
            Return mstrVersaoAtual
        End Get
        Set(ByVal Value As String)
            mstrVersaoAtual = Value
            ' Builds the dotted form from the first digit, the second digit and the last two
            ' characters. For example, "1124" becomes "1.1.24".
            mstrVersaoAtualCompleta = Left(Value, 1) & "." & Mid(Value, 2, 1) & "." & Right(Value, 2)
        End Set
    End Property
    Public ReadOnly Property SomenteLeitura() As Boolean
        Get
            Return mblnSomenteLeitura
        End Get
    End Property

    Default Public ReadOnly Property TemTabelasModulo(ByVal sistema As MainShared.ESistemasWelralix) As Boolean
        Get
            ' Default property. The enum value is used directly as the array index.
            Return mblnTemTabelasModulo(sistema)
        End Get
    End Property
    Public ReadOnly Property VersaoTabelasModulo(ByVal sistema As MainShared.ESistemasWelralix) As String
        Get
            Return mstrVersaoTabelasModulo(sistema)
        End Get
    End Property
#End Region

End Class
