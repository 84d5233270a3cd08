' Holds the application's shared state: the open database, the selected employer, the current
' competence month with its neighbouring months, folder paths and the fixed lists. Init must run
' first, since it fills the folder paths and creates ListasFixas; Terminate disposes of that
' object. OpenedDb classifies the database by its path, hands its connection to DbConnector and
' resets the employer and month values, while ClosedDb clears them again. A stack of forms lets
' nested wait-cursor calls restore a form's default cursor only when its outermost call is
' released.
Imports System.IO
Imports Welralix.DAL

Friend Class MyApp

    Public Shared db As AdoNetDatabase
    Public Shared nav As CNavegacao
    Public Shared Competencia As New Competencia
    Public Shared CompetenciaAnterior As New Competencia
    Public Shared CompetenciaSeguinte As New Competencia

    Public Shared TipoBd As ETipoBd
    Public Shared EmpregadorSelecionado As EmpregadorEmpresas

    ' Indica, em unidades de pixel, a espacejamento entre janelas filho e o limite superior esquerdo do ambiente MDI 
    Public Shared ReadOnly ChildUpper As New Point(ChildLeft, ChildTop1)
    ''' <summary>
    ''' These shared fields are built from constants, so their declaration order does not matter;
    ''' this lower position lands at x 5, y 199.
    ''' </summary>
    Public Shared ReadOnly ChildLower As New Point(ChildLeft, ChildTop2)
    Public Const ChildLeft As Integer = 5
    Public Const ChildTop1 As Integer = 5
    ''' <summary>
    ''' 5 + 194 = 199 pixels from the top of the MDI area.
    ''' </summary>
    Public Const ChildTop2 As Integer = ChildTop1 + 194

    Public Const ChildGap As Integer = 2

    Public Shared ListasFixas As ListasFixas

    Private Shared _mainForm As Form

    Private Shared _pastaApp As String,
        _pastaSaida As String,
        _pastaModelos As String,
        _pastaSistema As String,
        _pastaLocalAppData As String,
        _arquivoIni As String

    ''' <summary>
    ''' Each call builds a new MdiEsocial; nothing is cached.
    ''' </summary>
    Public Shared Function CreateMdiFormInstance() As Form
        Return New MdiEsocial
    End Function

    Public Shared Sub Init(mainAppForm As Form)
        _mainForm = mainAppForm

        _pastaApp = My.Application.Info.DirectoryPath
        _pastaSaida = Path.Combine(_pastaApp, "Saida\")
        _pastaModelos = Path.Combine(_pastaApp, "Modelos\")
        _pastaSistema = Path.Combine(_pastaApp, "Sistema\")
        ' Each folder is combined with a trailing backslash, so the stored values end in a
        ' separator.
        _pastaLocalAppData = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Welralix\")
        ' This must follow the previous line, because CombinarPastaLocalAppData reads
        ' _pastaLocalAppData; before Init it holds Nothing, and Path.Combine throws on Nothing.
        _arquivoIni = CombinarPastaLocalAppData("Welralix.ini")

        ListasFixas = New ListasFixas
    End Sub

    Public Shared Sub Terminate()
        If Not ListasFixas Is Nothing Then ListasFixas.Dispose()
    End Sub

    Public Shared Sub OpenedDb(dataBase As AdoNetDatabase, dataCompetencia As Date, caminhoBd As String, tipoBdInformado As ETipoBd)
        ' The history pattern is tested before the copy pattern, so a path matching both is
        ' treated as history; anything else counts as the current database.
        If BdAux.BdUsaPadraoNomeHistoria(caminhoBd) Then
            TipoBd = ETipoBd.BdHistoria
        Else
            If BdAux.BdUsaPadraoNomeCopia(caminhoBd) Then
                TipoBd = ETipoBd.BdCopia
            Else
                TipoBd = ETipoBd.BdCorrente
            End If
        End If

        db = dataBase
        Welralix.DAL.DbConnector.SetConnection(db.Connection, db.ProviderFactory)
        ' The previous employer belonged to the old database, so it is cleared until one is chosen
        ' again.
        MyApp.EmpregadorSelecionado = Nothing
        MyApp.Competencia.Data = dataCompetencia
        ' AddMonths clamps to the end of the target month, so day 31 moved into a 30-day month
        ' becomes day 30.
        MyApp.CompetenciaAnterior.Data = dataCompetencia.AddMonths(-1)
        MyApp.CompetenciaSeguinte.Data = dataCompetencia.AddMonths(1)
    End Sub

    Public Shared Sub ClosedDb()
        ' The Competencia values are left as they were; only the employer and the connection are
        ' dropped.
        MyApp.EmpregadorSelecionado = Nothing
        Welralix.DAL.DbConnector.SetConnection(Nothing, Nothing)
        db = Nothing
    End Sub

	Public Shared ReadOnly Property MainForm() As Form
        Get
            Return _mainForm
        End Get
    End Property

    Public Shared ReadOnly Property PastaApp() As String
        Get
            Return _pastaApp
        End Get
    End Property
    Public Shared ReadOnly Property PastaSaida() As String
        Get
            Return _pastaSaida
        End Get
    End Property
    Public Shared ReadOnly Property PastaModelos() As String
        Get
            Return _pastaModelos
        End Get
    End Property
    Public Shared ReadOnly Property PastaSistema() As String
        Get
            Return _pastaSistema
        End Get
    End Property
    Public Shared ReadOnly Property PastaLocalAppData() As String
        Get
            Return _pastaLocalAppData
        End Get
    End Property
    Public Shared ReadOnly Property ArquivoIni() As String
        Get
            Return _arquivoIni
        End Get
    End Property

    Public Shared Function CombinarPastaApp(nomeArquivo As String) As String
        Return Path.Combine(_pastaApp, nomeArquivo)
    End Function
    Public Shared Function CombinarPastaSaida(nomeArquivo As String) As String
        Return Path.Combine(_pastaSaida, nomeArquivo)
    End Function
    Public Shared Function CombinarPastaModelos(nomeArquivo As String) As String
        Return Path.Combine(_pastaModelos, nomeArquivo)
    End Function
    Public Shared Function CombinarPastaSistema(nomeArquivo As String) As String
        Return Path.Combine(_pastaSistema, nomeArquivo)
    End Function
    Public Shared Function CombinarPastaLocalAppData(nomeArquivo As String) As String
        Return Path.Combine(_pastaLocalAppData, nomeArquivo)
    End Function


    Public Shared Sub OpenDatabaseConnection()
    End Sub

    ' Gerenciamento do cursor

    Shared pilhaDeForms As System.Collections.Stack

    Public Shared Sub SetWaitCursor()
        SetWaitCursor(_mainForm, False)
    End Sub

    Public Shared Sub SetWaitCursor(clickableCursor As Boolean)
        SetWaitCursor(_mainForm, clickableCursor)
    End Sub

    Public Shared Sub SetWaitCursor(form As Form, Optional clickableCursor As Boolean = False)
        ' The stack is created lazily on first use.
        If IsNothing(pilhaDeForms) Then pilhaDeForms = New System.Collections.Stack
        ' A form is pushed again on every call, even if already present, so the stack depth
        ' records how deeply the calls are nested.
        pilhaDeForms.Push(form)
        If clickableCursor Then
            form.Cursor = Cursors.AppStarting
        Else
            form.Cursor = Cursors.WaitCursor
        End If
    End Sub

    Public Shared Sub ReleaseWaitCursor(Optional forceRelease As Boolean = False)
        ' Extra release calls with nothing pushed are ignored.
        If pilhaDeForms Is Nothing OrElse pilhaDeForms.Count = 0 Then Exit Sub
        Dim form = DirectCast(pilhaDeForms.Pop(), Form)
        ' Example: two Set calls on form A followed by one Release leave A in the stack, so its
        ' cursor stays busy; the second Release restores it.
        Dim releaseCursor = Not pilhaDeForms.Contains(form)
        ' forceRelease resets the cursor but still pops only one entry, so older entries for the
        ' form remain.
        If releaseCursor Or forceRelease Then form.Cursor = Cursors.Default
    End Sub

End Class
