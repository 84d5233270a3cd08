''' <summary>
''' Builds a report that compares, for each selected employee, the contribution values returned in
''' eSocial 5001 events for the current competence with the values in the payroll tables.
''' btnOK_Click filters Funcionarios, then for each employee sets mFuncId and calls Verificar5001.
''' Verificar5001 loads that employee's return rows into the parallel arrays and labels each one by
''' TipoValor. For three-digit types it calls BuscarNaFolhaCP, which replaces the tomador and
''' payroll value by reference and may raise mTemDiferenca. Rows collected in mFiltro feed the
''' Crystal report, and mMonC must already be loaded by Load because BuscarNaFolhaCP reads it.
''' </summary>
Class RelConferirCP

    ''' <summary>
    ''' Copied from chkSomenteDiferenca before the employee loop and read by Verificar5001 to drop
    ''' employees that have no difference.
    ''' </summary>
    Private mSomenteDiferenca As Boolean
    ''' <summary>
    ''' Current employee, set by btnOK_Click before each Verificar5001 call and used in the queries
    ''' of both Verificar5001 and BuscarNaFolhaCP.
    ''' </summary>
    Private mFuncId As Integer
    ''' <summary>
    ''' One report row; the list of these is bound to the report table eSocial_ConferirCP_ttx.
    ''' </summary>
    Private Class RelatorioTtx
        Public FuncionarioId As Integer
        Public Tomador As String
        Public Descricao As String
        Public Vlr_eSocial As Decimal
        Public Vlr_Folha As Decimal
    End Class
    ''' <summary>
    ''' Gathers the rows of every employee processed by btnOK_Click; Verificar5001 only ever appends
    ''' to it.
    ''' </summary>
    Private mFiltro As New List(Of RelatorioTtx)
    ''' <summary>
    ''' Reset to False at the start of each employee, then set by Verificar5001 or BuscarNaFolhaCP
    ''' when an eSocial value differs from its payroll value.
    ''' </summary>
    Private mTemDiferenca As Boolean
    ''' <summary>
    ''' Parallel per-employee buffers indexed from 1 (slot 0 is never written), sized anew for each
    ''' employee to its count of return rows.
    ''' </summary>
    Private mtipoValor(30) As Long
    Private mTomador(30) As String
    Private mDescricao(30) As String
    Private mVlreSocial(30) As Decimal
    Private mVlrFolha(30) As Decimal

    ''' <summary>
    ''' Rows of MonitorCodigos, opened on Load and closed on FormClosed; BuscarNaFolhaCP reads
    ''' CodINSSFer from its current row.
    ''' </summary>
    Private mMonC As IRecordset

    Private Sub RelConferirCP_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Dispose runs after the recordset is closed, so the close never touches a disposed form.
        mMonC.CloseRecordset()

        'limpa o cache de memória
        Dispose()
    End Sub

    Private Sub RelConferirCP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Loaded once per form so that every call to BuscarNaFolhaCP can compare event codes
        ' against CodINSSFer.
        mMonC = MyApp.db.ExecuteDataSet("SELECT * FROM MonitorCodigos", True, Nothing)

        optAmbienteProducao.Checked = True
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' Every query below builds its company filter from the selected employer, so the report
        ' cannot run without one.
        If MyApp.EmpregadorSelecionado Is Nothing Then
            MsgBox("É necessário escolher um empregador.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        MyApp.SetWaitCursor()

        Dim rpt As New CrystalHelper
        rpt.OpenReport(MyApp.CombinarPastaModelos("eSocial_ConferirCP.rpt"))
        rpt.ChangeTablesLocation(MyApp.db.DatabasePathAndName, False)

        Dim vTipoAmbiente As Integer
        If optAmbienteProducao.Checked Then
            vTipoAmbiente = 1
        Else
            vTipoAmbiente = 2
        End If

        mSomenteDiferenca = chkSomenteDiferenca.Checked

        Dim ass As String = "r"
        Dim vTipoEvento As String
        Dim itens As New List(Of String)
        itens.Add(5001)
        vTipoEvento = String.Format(" AND {0}.TipoEvento IN ({1})", ass, String.Join(",", itens))

        Dim vEmpresas As String = String.Join(",", MyApp.EmpregadorSelecionado.ListaEmpresasSelecionadas)
        Dim vWhereEmpresa As String = String.Format(" WHERE Empresa IN ({0})", vEmpresas)

        ' Employees with Atividade = 3 are kept only when the DataRescisao comparison built by
        ' AnoMesToDbString with ">=" against the competence month holds; every other employee
        ' passes through the True branch of IIf.
        Dim vAtivos As String = String.Format(" AND IIf(Atividade={0},", _
                                            3) & _
                                String.Format(" {0}, True)", _
                                            DbHelper.AnoMesToDbString("DataRescisao", MyApp.Competencia.AnoMes, ">="))

        If optMatricula.Checked Then
            ' Val turns non-numeric text into 0, so an invalid matricula yields a filter on
            ' Matricula = 0.
            vAtivos &= String.Format(" AND Matricula = {0}", CInt(Val(txtMatricula.Text)))
        End If

        ' mFuncId must be set before each Verificar5001 call, because that method takes the
        ' employee from the field and not from a parameter.
        Dim rsFunc As IRecordset = MyApp.db.ExecuteDataSet(String.Concat("SELECT * FROM Funcionarios", vWhereEmpresa, vAtivos), True, Nothing)
        While Not rsFunc.EOF
            mFuncId = rsFunc.FieldVal("FuncionarioID")
            Verificar5001()
            rsFunc.MoveNext()
        End While

        ' An empty mFiltro means no employee added rows, either because there were no 5001 returns
        ' or because only differences were requested and none were found.
        If mFiltro.Count > 0 Then
            rpt.SetTableDataSource("eSocial_ConferirCP_ttx", mFiltro)

            rpt.PreviewReport("Conferência da Contribuição Previdenciária (CP)", MyApp.MainForm)
        Else
            MsgBox("Não há nada a ser impresso.")
        End If

        MyApp.ReleaseWaitCursor(False)

    End Sub

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

    Private Sub optMatricula_CheckedChanged(ByVal sender As System.Object, _
                                                                   ByVal e As System.EventArgs) _
                                                                   Handles optMatricula.CheckedChanged
        txtMatricula.Enabled = optMatricula.Checked
    End Sub

    ''' <summary>
    ''' Reads the current employee's 5001 return rows for the competence date and records one report
    ''' line per row in the parallel arrays.
    ''' </summary>
    Private Sub Verificar5001()
        Dim Filtro As String

        Filtro = String.Concat("SELECT * FROM EsocialMsgEventoRetorno", _
                                    String.Format(" WHERE FuncionarioID = {0}", mFuncId), _
                                    String.Format(" AND DtCompetencia = {0}", DbHelper.DateToDBString(MyApp.Competencia.Data)), _
                                    " AND TipoEvento=5001")
        Dim rsEvt As AdoNetRecordset = MyApp.db.ExecuteDataSet(Filtro, True, Nothing)
        ' ReDim without Preserve clears the previous employee's values; sizing to RecordCount
        ' leaves exactly enough slots for rows 1 to RecordCount.
        ReDim mtipoValor(rsEvt.RecordCount), mTomador(rsEvt.RecordCount), mDescricao(rsEvt.RecordCount), mVlreSocial(rsEvt.RecordCount), mVlrFolha(rsEvt.RecordCount)

        Dim j As Integer
        j = 0
        mTemDiferenca = False
        With rsEvt
            Dim vDescri As String
            Dim vTomad As String
            Dim vVlreSocial As Decimal
            Dim vVlrFolha As Decimal
            Dim tpValor As Integer
            While Not rsEvt.EOF
                tpValor = .FieldVal("TipoValor")

                vDescri = Nothing
                ' Rows without a positive CodDepto get a Nothing tomador, and BuscarNaFolhaCP may
                ' later fill it from payroll.
                If .FieldVal("CodDepto") > 0 Then
                    vTomad = .FieldVal("CodDepto")
                Else
                    vTomad = Nothing
                End If

                vVlreSocial = .FieldVal("Valor")
                ' ValorDesconto is the starting payroll value; for three-digit types
                ' BuscarNaFolhaCP may replace it by reference.
                vVlrFolha = .FieldVal("ValorDesconto")

                j = j + 1
                mtipoValor(j) = tpValor
                mDescricao(j) = Nothing
                mTomador(j) = vTomad
                mVlreSocial(j) = vVlreSocial
                mVlrFolha(j) = vVlrFolha

                Select Case tpValor
                    ' Six-digit codes are compared directly between Valor and ValorDesconto
                    ' without a payroll lookup. For example, 108201 becomes "108201-CP
                    ' empregado/avulso (8%, 9%, 11%)", and a code in the range with no matching
                    ' case gets only "code-" as its label.
                    Case 108000 To 110000
                        Select Case tpValor
                            Case 108201  '	CP empregado/avulso (8%, 9%, 11%)
                                vDescri = "CP empregado/avulso (8%, 9%, 11%)"
                            Case 108202 '	CP empregado rural curto prazo (8%)
                                vDescri = "CP empregado rural curto prazo (8%)"
                            Case 108203 '	CP empregado doméstico ou segurado especial (8%, 9%, 11%)
                                vDescri = "CP empregado doméstico ou segurado especial (8%, 9%, 11%)"
                            Case 108204 '	CP segurado especial curto prazo (8%)
                                vDescri = "CP segurado especial curto prazo (8%)"
                            Case 108221 '	CP empregado/avulso 13° salário (8%, 9%, 11%)
                                vDescri = "CP empregado/avulso 13° salário (8%, 9%, 11%)"
                            Case 108222 '	CP empregado rural curto prazo 13° (8%)
                                vDescri = "CP empregado rural curto prazo 13° (8%)"
                            Case 108223 '	CP empregado doméstico ou segurado especial 13° (8%, 9%, 11%)
                                vDescri = "CP empregado doméstico ou segurado especial 13° (8%, 9%, 11%)"
                            Case 108224 '	CP segurado especial curto prazo 13° (8%)
                                vDescri = "CP segurado especial curto prazo 13° (8%)"
                            Case 109901 ' CP contribuinte individual (11%)
                                vDescri = "CP contribuinte individual (11%)"
                            Case 109902 ' CP contribuinte individual (20%)
                                vDescri = "CP contribuinte individual (20%)"
                        End Select
                        vDescri = String.Format("{0}-{1}", tpValor, vDescri)
                        If vVlreSocial <> vVlrFolha Then mTemDiferenca = True

                    ' The first two digits pick the type and the third digit marks the 13th
                    ' salary. For example, TipoValor 211 gives vTipo 21 and ind13 1, which is
                    ' labeled "211-INSS Desconto 13º". Codes outside both ranges leave vDescri as
                    ' Nothing.
                    Case 110 To 991
                        Dim vTipo As Integer = CInt(CStr(.FieldVal("tipoValor")).Substring(0, 2))
                        Dim ind13 As Integer = CInt(CStr(.FieldVal("tipoValor")).Substring(2, 1))
                        Select Case vTipo
                            Case 11
                                If ind13 = 0 Then
                                    vDescri = "110-INSS Base Mês (Folha + Férias)"
                                Else
                                    vDescri = "111-INSS Base 13º"
                                End If
                                BuscarNaFolhaCP(vTipo, ind13, vTomad, vVlreSocial, vVlrFolha)
                            Case 19
                                If ind13 = 0 Then
                                    vDescri = "190-INSS Mês - CP exclusiva do empregado"
                                Else
                                    vDescri = "191-INSS 13 - CP exclusiva do empregado"
                                End If
                                BuscarNaFolhaCP(vTipo, ind13, vTomad, vVlreSocial, vVlrFolha)
                            Case 21
                                If ind13 = 0 Then
                                    vDescri = "210-INSS Desconto Mês (Folha + Férias)"
                                Else
                                    vDescri = "211-INSS Desconto 13º"
                                End If
                                BuscarNaFolhaCP(vTipo, ind13, vTomad, vVlreSocial, vVlrFolha)
                            ' Types 31 and 32 ignore ind13 in their label, but it is still passed
                            ' to the lookup.
                            Case 31
                                vDescri = "310-Salário Família"
                                BuscarNaFolhaCP(vTipo, ind13, vTomad, vVlreSocial, vVlrFolha)
                            Case 32
                                vDescri = "320-Salário Maternidade"
                                BuscarNaFolhaCP(vTipo, ind13, vTomad, vVlreSocial, vVlrFolha)
                        End Select
                End Select

                ' These are written again because BuscarNaFolhaCP may have changed vTomad and
                ' vVlrFolha by reference; the eSocial value stays as read.
                mDescricao(j) = vDescri
                mTomador(j) = vTomad
                mVlrFolha(j) = vVlrFolha

                rsEvt.MoveNext()
            End While
        End With

        ' Rows are skipped only when "only differences" is checked and none of this employee's
        ' rows differed; otherwise all of the employee's rows are added, including those that
        ' match.
        If Not (mSomenteDiferenca And mTemDiferenca = False) Then

            Dim i As Integer

            For i = 1 To j

                Dim linha As New RelatorioTtx
                linha.FuncionarioId = mFuncId
                linha.Descricao = mDescricao(i)
                linha.Tomador = mTomador(i)
                linha.Vlr_eSocial = mVlreSocial(i)
                linha.Vlr_Folha = mVlrFolha(i)

                mFiltro.Add(linha)
            Next
        End If

        rsEvt.CloseRecordset()
    End Sub

    ''' <summary>
    ''' Looks up the payroll value for one eSocial row. VlreSocial is only compared, while Tomador
    ''' and VlrFolha are returned through ByRef. The method sets mTemDiferenca whenever the final
    ''' payroll value differs from VlreSocial.
    ''' </summary>
    Private Sub BuscarNaFolhaCP(tpValor As Integer, ind13 As Integer, ByRef Tomador As String, VlreSocial As Decimal, ByRef VlrFolha As Decimal)
        Dim IsTomador As Boolean

        Dim rsTomador As IRecordset
        ' Tomador launches are used only when that module is enabled and the employee has launches
        ' on the competence date; IsTomador then makes every match below also report the row's
        ' CodDepto.
        If MainShared.gclsBancoDados(MainShared.ESistemasWelralix.qiTomador) Then
            rsTomador = MyApp.db.ExecuteDataSet(String.Concat("SELECT ff.*, e.NatRubrica, e.CodIncidContrPrevid FROM TomLancamentos AS ff INNER JOIN Eventos AS e ON ff.Codigo = e.Codigo", _
                                              String.Format(" WHERE ff.FuncionarioID = {0}", mFuncId), _
                                              String.Format(" AND DataCalculo = {0}", _
                                                            DbHelper.DateToDBString(MyApp.Competencia.Data))), True, Nothing)
            IsTomador = rsTomador.RecordCount > 0
        End If

        ' Without tomador launches, the query falls back to FuncionarioFolha for the employee, and
        ' that query has no date filter.
        If Not IsTomador Then
            rsTomador = MyApp.db.ExecuteDataSet(String.Concat("SELECT ff.*, e.NatRubrica, e.CodIncidContrPrevid FROM FuncionarioFolha AS ff INNER JOIN Eventos AS e ON ff.Codigo = e.Codigo", _
                                              String.Format(" WHERE ff.FuncionarioID = {0}", mFuncId)), True, Nothing)
        End If

        Dim achouEvt As Boolean
        Dim Evento As Integer
        achouEvt = False
        Dim valorFolha As Decimal = Decimal.Zero
        ' For type 21 a first pass only checks whether any row carries the CodINSSFer code taken
        ' from the current MonitorCodigos row.
        If tpValor = 21 Then ' Cálculo do Inss
            'caso seja cálculo de INSS de movimentação, deve somar todas as linhas de descontos em folha
            Do While Not rsTomador.EOF
                Evento = rsTomador.FieldVal("Codigo")
                If Evento = mMonC.FieldVal("CodINSSFer") Then
                    achouEvt = True
                    Exit Do
                End If
                rsTomador.MoveNext()
            Loop
            ' The presence pass leaves the cursor past the match or at EOF, so it is rewound; the
            ' guard skips MoveFirst on an empty set.
            If rsTomador.RecordCount > 0 Then rsTomador.MoveFirst()
            If achouEvt Then
                'somatória se houver
                Do While Not rsTomador.EOF
                    If rsTomador.FieldVal("CodIncidContrPrevid") = "31" Then
                        valorFolha = valorFolha + rsTomador.FieldVal("Valor")
                        If IsTomador Then Tomador = rsTomador.FieldVal("CodDepto")
                    End If
                    rsTomador.MoveNext()
                Loop

                ' A positive sum replaces VlrFolha and returns at once, so per-row matching runs
                ' only when no CodINSSFer row exists.
                If valorFolha > Decimal.Zero Then
                    VlrFolha = valorFolha
                    If VlreSocial <> VlrFolha Then mTemDiferenca = True
                    Exit Sub
                End If
            End If
        End If

        ' Stops at the first row of the type's own codes whose Valor equals the eSocial value; if
        ' none does, VlrFolha keeps the value passed in.
        Do While Not rsTomador.EOF
            'Verificar se o valor bateu com o que está no sistema da folha
            'Pegar o código do Departamento

            'analisar se existe no sistema
            Evento = rsTomador.FieldVal("Codigo")
            achouEvt = False

            ' Each type matches rows by its own rule: 11 uses event codes 291 or 289 for the month
            ' and 287 for the 13th; 19 uses incidence "21" for the month and "22" for the 13th; 21
            ' accepts "31" or "32"; 31 uses code 3; 32 uses "21".
            Select Case tpValor
                Case 11 ' 	INSS Contrib. Empregado e Avulso
                    If ind13 = 0 Then
                        If Evento = 291 Or Evento = 289 Then
                            achouEvt = True
                        End If
                    Else

                        If Evento = 287 Then
                            achouEvt = True
                        End If
                    End If

                Case 19 'Inss Contrib. Individual
                    If ind13 = 0 Then
                        If rsTomador.FieldVal("CodIncidContrPrevid") = "21" Then
                            achouEvt = True
                        End If
                    Else
                        If rsTomador.FieldVal("CodIncidContrPrevid") = "22" Then
                            achouEvt = True
                        End If
                    End If
                Case 21 'INSS Desconto (Apure) Mês/13. salário 	211-INSS Desconto 13º
                    If rsTomador.FieldVal("CodIncidContrPrevid") = "31" Or _
                        rsTomador.FieldVal("CodIncidContrPrevid") = "32" Then
                        achouEvt = True
                    End If

                Case 31  '310-Salário Família
                    If Evento = 3 Then
                        achouEvt = True
                    End If

                Case 32  '320-Salário Maternidade
                    If rsTomador.FieldVal("CodIncidContrPrevid") = "21" Then
                        achouEvt = True
                    End If
            End Select

            ' Tomador is overwritten on every row visited, so it ends as the CodDepto of the
            ' matched row, or of the last row when nothing matched.
            If IsTomador Then Tomador = rsTomador.FieldVal("CodDepto")

            ' A row counts only when it matches the type's rule and its Valor equals the eSocial
            ' value, so a match always leaves the two values equal.
            If achouEvt And VlreSocial = rsTomador.FieldVal("Valor") Then

                VlrFolha = rsTomador.FieldVal("Valor")

                Exit Do
            End If
            rsTomador.MoveNext()
        Loop

        ' Reached after the loop or when the sum was zero; a value left unchanged that already
        ' differed still flags the employee.
        If VlreSocial <> VlrFolha Then mTemDiferenca = True

    End Sub

    Private Sub btnOK_CursorChanged(sender As Object, e As EventArgs) Handles btnOK.CursorChanged

    End Sub
End Class
