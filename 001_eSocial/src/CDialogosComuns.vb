' Wraps the Windows Forms open, save and folder-browse dialogs behind one object that keeps the
' chosen directory and file name between calls. Callers set Diretorio, NomeArquivo or
' CaminhoCompleto, add filters with AdicionarFiltro and set the title, then call MostrarDialogo,
' which dispatches to the open/save routine or the folder routine. Those routines read the stored
' filters, directory and name as the dialog's starting values. On OK they overwrite the stored
' values with the user's choice, so the properties read afterwards reflect the last confirmed
' dialog.
Option Strict On
Option Explicit On

Imports System.IO

Friend Class CDialogosComuns

#Region "Public enums"

    Public Enum ETipoDialogo
        etdAbrir
        etdSalvar
        etdProcurarPasta
    End Enum

#End Region

#Region "Private variables"

    Private mDiretorio As String
    Private mNomeArquivo As String
    ''' <summary>
    ''' File names without directory from the last multi-select open; reset to Nothing at the start
    ''' of every open/save run, and combined with mDiretorio by CaminhoCompleto.
    ''' </summary>
    Private mArquivos() As String
    ''' <summary>
    ''' Parallel to mFiltros, both indexed 0 to mTotalFiltros-1, one description per filter pattern.
    ''' </summary>
    Private mDescricao() As String
    Private mFiltros() As String
    Private mTotalFiltros As Short
    ''' <summary>
    ''' 1-based position of the default filter, matching FileDialog.FilterIndex; stays 0 when no
    ''' filter was marked as default.
    ''' </summary>
    Private mIndFiltroPadrao As Int32
    Private mPermitirArquivosMultiplos As Boolean

#End Region

#Region "Public variables"

    Public TituloJanela As String
    Public ProcurarPastaMostrarBotaoNovaPasta As Boolean = True

#End Region

#Region "Public methods"

    Public Function MostrarDialogo(ByVal tipoDialogo As ETipoDialogo) As Boolean

        Select Case tipoDialogo

            Case ETipoDialogo.etdAbrir, ETipoDialogo.etdSalvar
                Return MostrarDialogoAbrirSalvar(tipoDialogo)

            Case ETipoDialogo.etdProcurarPasta
                Return MostrarDialogoProcurarPasta()

        End Select

    End Function

    ''' <summary>
    ''' Appends a description/pattern pair; with manterAnteriores False, every earlier filter and
    ''' the default mark are discarded first. The default index is taken after the count is
    ''' incremented, so it is 1-based: adding a first filter with filtroPadrao True gives
    ''' mIndFiltroPadrao 1.
    ''' </summary>
    Public Sub AdicionarFiltro(ByVal descricao As String, ByVal filtro As String, _
            Optional ByVal manterAnteriores As Boolean = True, Optional ByVal filtroPadrao As Boolean = False)

        If (manterAnteriores) Then

            ' ReDim to the old count grows each array by one slot, at index mTotalFiltros, for the
            ' new pair.
            ReDim Preserve mDescricao(mTotalFiltros)
            ReDim Preserve mFiltros(mTotalFiltros)

        Else

            mTotalFiltros = 0
            mIndFiltroPadrao = 0
            ReDim mDescricao(mTotalFiltros)
            ReDim mFiltros(mTotalFiltros)

        End If

        mDescricao(mTotalFiltros) = descricao
        mFiltros(mTotalFiltros) = filtro
        mTotalFiltros += CType(1, Short)

        If (filtroPadrao) Then
            mIndFiltroPadrao = mTotalFiltros
        End If

    End Sub

#End Region

#Region "Properties"

    Public Property CaminhoCompleto() As String

        Get

            ' With multi-select on and a file list present, returns the directory and the quoted
            ' names: directory X with a.txt and b.txt gives "X": "a.txt" "b.txt".
            If (mPermitirArquivosMultiplos AndAlso mArquivos IsNot Nothing AndAlso mArquivos.Count > 0) Then
                Return String.Format("""{0}"": {1}", mDiretorio, String.Join(" ", mArquivos.Select(Function(item) $"""{item}""")))
            End If

            ' Otherwise returns whichever of directory and name is set, and joins them with
            ' Path.Combine when both are present.
            If (String.IsNullOrEmpty(mNomeArquivo) AndAlso String.IsNullOrEmpty(mDiretorio)) Then
                Return ""
            ElseIf (String.IsNullOrEmpty(mNomeArquivo)) Then
                Return mDiretorio
            ElseIf (String.IsNullOrEmpty(mDiretorio)) Then
                Return mNomeArquivo
            Else
                Return Path.Combine(mDiretorio, mNomeArquivo)
            End If

        End Get
        Set(ByVal value As String)
            ' An empty value clears both parts; a non-empty path is split into its directory
            ' (passed through NormalizarPath) and its file name, so X\a.txt gives X and a.txt.
            If (value.Length = 0) Then
                mDiretorio = ""
                mNomeArquivo = ""
            Else
                mDiretorio = NormalizarPath(Path.GetDirectoryName(value))
                mNomeArquivo = Path.GetFileName(value)
            End If
        End Set

    End Property

    Public Property Diretorio() As String
        Get
            Return mDiretorio
        End Get
        Set(ByVal Value As String)
            mDiretorio = NormalizarPath(Value)
        End Set
    End Property

    Public Property NomeArquivo() As String
        Get
            Return mNomeArquivo
        End Get
        Set(ByVal Value As String)
            mNomeArquivo = Value
        End Set
    End Property

    Public Property PermitirArquivosMultiplos() As Boolean
        Get
            Return mPermitirArquivosMultiplos
        End Get
        Set(ByVal value As Boolean)
            mPermitirArquivosMultiplos = value
        End Set
    End Property

    Public ReadOnly Property Arquivos() As String()
        Get
            Return mArquivos
        End Get
    End Property

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Builds an OpenFileDialog or SaveFileDialog from the stored state, shows it modally and
    ''' returns True only on OK, after copying the chosen name and directory back. On any other
    ''' result the stored directory and name are left as they were.
    ''' </summary>
    Private Function MostrarDialogoAbrirSalvar(ByVal tipoDialogo As ETipoDialogo) As Boolean

        Dim dlg As System.Windows.Forms.FileDialog
        Dim filtroUnico As String = Nothing
        Dim dlgResult As DialogResult

        'Faz a criação necessária
        mArquivos = Nothing
        If (tipoDialogo = ETipoDialogo.etdAbrir) Then

            dlg = New OpenFileDialog()
            dlg.CheckFileExists = True
            CType(dlg, OpenFileDialog).Multiselect = mPermitirArquivosMultiplos
            ' An empty title is replaced by a default that is written into the public TituloJanela
            ' field, so later calls on this instance keep that title.
            If (Len(TituloJanela) = 0) Then
                TituloJanela = "Abrir"
            End If

        Else

            dlg = New SaveFileDialog()
            CType(dlg, SaveFileDialog).OverwritePrompt = True
            If (Len(TituloJanela) = 0) Then
                TituloJanela = "Salvar"
            End If

        End If

        'Mapeia todos os filtros para uma string unica, do tipo:
        '"descricao|*.ext|descricao2|*.ext2"
        If (mTotalFiltros > 0) Then

            Dim intCounter As Integer

            For intCounter = 0 To mTotalFiltros - 1
                filtroUnico = filtroUnico & _
                        "|" & mDescricao(intCounter) & "|" & mFiltros(intCounter)
            Next

            filtroUnico = filtroUnico.Substring(1)

        End If

        'Passa as configuracoes
        dlg.Title = TituloJanela
        ' With no filters added, filtroUnico is still Nothing and the dialog gets no filter.
        dlg.Filter = filtroUnico
        dlg.FilterIndex = mIndFiltroPadrao
        dlg.InitialDirectory = mDiretorio
        dlg.FileName = mNomeArquivo

        'Mostra o dialogo e 
        'se o usuário clicar em Cancelar sai
        dlgResult = dlg.ShowDialog()
        If (dlgResult <> DialogResult.OK) Then
            dlg.Dispose()
            Return False
        End If

        'Retorna o nome e diretorio final
        mNomeArquivo = Path.GetFileName(dlg.FileName)
        ' FileName holds the full path of the chosen file (the first one when several are
        ' selected), so it is split back into the two stored parts.
        mDiretorio = NormalizarPath(Path.GetDirectoryName(dlg.FileName))
        ' Only the open dialog fills the list; SafeFileNames carries names without directory,
        ' which CaminhoCompleto pairs with mDiretorio.
        If (mPermitirArquivosMultiplos AndAlso tipoDialogo = ETipoDialogo.etdAbrir) Then

            'Lista de arquivos
            mArquivos = CType(dlg, OpenFileDialog).SafeFileNames()

        End If

        dlg.Dispose()
        Return True

    End Function

    ''' <summary>
    ''' Shows the folder browser starting at mDiretorio. OK stores the normalized chosen folder,
    ''' while any other result empties mDiretorio, unlike the open/save routine, which keeps the
    ''' previous values.
    ''' </summary>
    Private Function MostrarDialogoProcurarPasta() As Boolean

        Dim dlg As New FolderBrowserDialog()

        'Prepara o dialogo de procurar pastas
        If (Len(TituloJanela) = 0) Then
            dlg.Description = "Selecione a pasta desejada."
        Else
            dlg.Description = TituloJanela
        End If
        dlg.SelectedPath = mDiretorio
        dlg.ShowNewFolderButton = ProcurarPastaMostrarBotaoNovaPasta

        'Mostra o dialogo e 
        'se o usuário clicar em Cancelar sai
        Select Case dlg.ShowDialog()

            Case DialogResult.OK
                mDiretorio = NormalizarPath(dlg.SelectedPath)
                dlg.Dispose()
                Return True

            Case Else
                mDiretorio = ""
                dlg.Dispose()
                Return False

        End Select

    End Function

#End Region

End Class
