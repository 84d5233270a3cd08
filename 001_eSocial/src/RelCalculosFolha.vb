''' <summary>
''' Builds a payroll-incidence report for the selected employer's employees, covering INSS, IRRF or
''' FGTS according to the options checked on the form. The OK handler copies the option states into
''' the three flags and loads the whole Eventos table into mEventos. It then walks each eligible
''' employee, gathering qualifying event values from FuncionarioFolha and from several HistFolha
''' payroll types into a list of RelatorioTtx rows. Each row is classified by Incidencia, which
''' reads whichever event row mEventos is positioned on, so every call follows a FindFirst on the
''' same event code. The list is bound to a Crystal report with the three flags and previewed, or a
''' message is shown when it is empty.
''' </summary>
Friend Class RelCalculosFolha
    ''' <summary>
    ''' Set from the form's options at the start of each OK click and read by Incidencia and the
    ''' employee loop to choose which sources and which incidence columns apply.
    ''' </summary>
    Private mblnInss As Boolean
    Private mblnIrrf As Boolean
    Private mblnFgts As Boolean
    ''' <summary>
    ''' Whole Eventos table, loaded once per OK click. It is searched with FindFirst for each event
    ''' code, and Incidencia reads its current row, so its cursor position is shared state.
    ''' </summary>
    Private mEventos As IRecordset

    ''' <summary>
    ''' Classifies the event row mEventos is currently positioned on, not the passed code, so
    ''' callers must FindFirst that code beforehand. Non-numeric fields become 0 through Val and
    ''' fall outside every range. When both flags are set, the IRRF block runs last and its result
    ''' overrides the INSS one. Example: CodIncidIrrf 13 gives "B", 45 gives "D", and 20 leaves the
    ''' result Nothing.
    ''' </summary>
    Private Function Incidencia(codRubrica As Integer) As String
        Dim tipo As String = Nothing

        If mblnInss Then
            Dim cod_inss As Double = Val(mEventos.FieldVal("CodIncidContrPrevid"))
            If cod_inss >= 11 And cod_inss <= 26 Then
                tipo = "B"
            ElseIf cod_inss >= 31 And cod_inss <= 35 Then
                tipo = "R"
            End If
        End If

        If mblnIrrf Then
            Dim ci As Double = Val(mEventos.FieldVal("CodIncidIrrf"))
            If ci >= 11 And ci <= 15 Then
                tipo = "B"
            ElseIf ci >= 31 And ci <= 35 Then
                tipo = "R"
            ElseIf ci >= 41 And ci <= 64 Then
                tipo = "D"
            End If
        End If

        Incidencia = tipo
    End Function

    ''' <summary>
    ''' One report line: employee, event code, amount, the "MM/yyyy" month it belongs to, and the
    ''' B/R/D type from Incidencia, which may be Nothing. The list is bound to the report table
    ''' named in SetTableDataSource.
    ''' </summary>
    Private Class RelatorioTtx
        Public FuncionarioId As Integer
        Public Evento As Short
        Public Valor As Decimal
        Public MesAno As String
        Public Tipo As String
    End Class


    ''' <summary>
    ''' The form is disposed as soon as it closes, so it is not reused after closing.
    ''' </summary>
    Private Sub RelCalculosFolha_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim relatorio As New List(Of RelatorioTtx)

        ' Nothing is queried or opened until an employer is chosen.
        If MyApp.EmpregadorSelecionado Is Nothing Then
            MsgBox("É necessário escolher um empregador.", vbExclamation)
            Exit Sub
        End If

        ' Flags are captured here because Incidencia and the loop below read the fields, not the
        ' controls.
        mblnInss = optINSS.Checked
        mblnIrrf = optIRRF.Checked
        mblnFgts = optFGTS.Checked

        MyApp.SetWaitCursor()

        ' Pegar datas
        Dim dtCompet As Date = MyApp.Competencia.Data
        Dim dtComptAnt As Date = MyApp.CompetenciaAnterior.Data

        ' Formata datas para saída em relatório
        Dim strCompet As String = Format(dtCompet, "MM/yyyy")
        Dim strComptAnt As String = Format(dtComptAnt, "MM/yyyy")

        ' Objeto de impressão
        Dim ch As New CrystalHelper

        ' Abrir relatório
        ch.OpenReport(MyApp.CombinarPastaModelos("eSocial_FolhaIncidencias.rpt"))
        ' Points the report's tables at the current database file before any data is supplied.
        ch.ChangeTablesLocation(MyApp.db.DatabasePathAndName, False)

        ' Pega variáveis necessárias pro parâmetro
        Dim strEmps As String = String.Join(",", MyApp.EmpregadorSelecionado.ListaEmpresasSelecionadas)

        ' Reloaded on every click so lookups see the current event table.
        mEventos = MyApp.db.ExecuteDataSet("SELECT * FROM Eventos ORDER BY Codigo", True, Nothing)


        ' Recordsets
        Dim RecEmps As IRecordset, RecFolha As IRecordset, tmpRec As IRecordset
        Dim recHist As IRecordset, recF7 As IRecordset

        ' Tratamento para data de demissão
        Dim sCriterio As String = String.Format(" WHERE Empresa IN ({0})", strEmps),
            sData As String = String.Concat(
                String.Format(" AND IIf(Atividade={0},", 3),
                String.Format(" {0}, True)", DbHelper.AnoMesToDbString("DataRescisao", MyApp.Competencia.AnoMes, ">="))
            )

        ' monta cláusula de matrícula
        Dim strMatricula As String = ""
        If optMatricula.Checked Then
            ' Val turns non-numeric or empty text into 0, so the query then filters on Matricula =
            ' 0.
            strMatricula = String.Format(" AND Matricula = {0}", CInt((Val(txtMatricula.Text))))
        End If

        ' Seleciona para cada funcionário
        RecEmps = MyApp.db.ExecuteDataSet(
            String.Concat(
                "SELECT * FROM Funcionarios",
                sCriterio, sData, strMatricula
            ), True, Nothing
        )

        Dim id_func As Integer,
            bNoTiraFolha As Boolean,
            ultMesFerPagto As Date,
            regCaixa As Boolean,
            evt As Short


        Do While Not RecEmps.EOF
            ' Employees admitted after the competence month contribute nothing and are skipped.
            If DataHora.AnoMes(RecEmps.FieldVal("Admissao")) > MyApp.Competencia.AnoMes Then GoTo prox
            id_func = RecEmps.FieldVal("FuncionarioID")
            ' Only positive amounts are read, ordered by event code; these are the values typed on
            ' the payroll screen.
            RecFolha = MyApp.db.ExecuteDataSet(
                String.Concat(
                    "SELECT * FROM FuncionarioFolha",
                    String.Format(" WHERE FuncionarioID = {0}", id_func),
                    " AND Valor > 0 ORDER BY Codigo"
                ), True, Nothing
            )

            ' Precisamos sabere ultimo mês de férias pra verificar o cálculo da 13 referente a férias.
            Dim recFerias As AdoNetRecordset = MyApp.db.ExecuteDataSet(
                String.Concat(
                    "SELECT UltPerFerPagto, UltPerFerIni FROM FuncionarioFerias",
                    String.Format(" WHERE FuncionarioID = {0}", id_func),
                    String.Format(" AND {0}", DbHelper.AnoMesToDbString("UltPerFerPagto", MyApp.Competencia.AnoMes, "="))
                ), True, Nothing
            )
            ' The query finds a row only if UltPerFerPagto falls in the competence month. When it
            ' does, the vacation history below is searched at the first day of the month in which
            ' that period started. Otherwise it is searched at the competence date.
            If recFerias.RecordCount > 0 Then ultMesFerPagto = DataHora.DiaUm(recFerias("UltPerFerIni")) Else ultMesFerPagto = MyApp.Competencia.Data

            bNoTiraFolha = False

            ' A rescission in the competence month forces the payroll-screen values to be read in
            ' the IRRF path even for companies with RegCaixa set.
            If DataHora.AnoMes(RecEmps.FieldVal("DataRescisao")) = MyApp.Competencia.AnoMes Then
                bNoTiraFolha = True
            End If

            ' An employee with no positive FuncionarioFolha rows is skipped entirely, including
            ' all HistFolha lookups below.
            If RecFolha.RecordCount = 0 Then GoTo prox

            ' Pegar informação se tem tire folha
            tmpRec = MyApp.db.ExecuteDataSet(
                String.Format("SELECT * FROM Empresas WHERE Empresa = {0}", RecEmps.FieldVal("Empresa")), True, Nothing
            )
            ' Read from the first row returned for the employee's company; it selects which IRRF
            ' sources are used.
            regCaixa = tmpRec.FieldVal("RegCaixa")


            If mblnIrrf Then ' Para IRRF considera remuneração
                ' Para quem tira folha com pagto no quarto dia útil, pegar remuneração do mês anterior
                If regCaixa Then
                    ' With RegCaixa set, IRRF takes TipoFolha 1 history from the previous
                    ' competence, labelled with the previous month, plus TipoFolha 4 history from
                    ' the current one.
                    recHist = MyApp.db.ExecuteDataSet(
                        String.Concat(
                            "SELECT * FROM HistFolha",
                            String.Format(" WHERE FuncionarioID={0}", id_func),
                            String.Format(" AND DataCalculo= {0}", DbHelper.DateTimeToDBString(MyApp.CompetenciaAnterior.Data)),
                            String.Format(" AND TipoFolha = {0}", 1)
                        ), True, Nothing
                    )
                    Dim id_evento As Short
                    Do While Not recHist.EOF
                        id_evento = recHist.FieldVal("Codigo")
                        ' Event code 1 is excluded in every loop of this handler.
                        If id_evento = 1 Then GoTo prox_hist_mes_ant

                        mEventos.FindFirst(String.Format("Codigo = {0}", id_evento))
                        If mEventos.NoMatch Then GoTo prox_hist_mes_ant
                        ' Events with an IRRF incidence code below 10, missing, or non-numeric are
                        ' left out of the IRRF report.
                        If Val(mEventos.FieldVal("CodIncidIrrf")) < 10 Then GoTo prox_hist_mes_ant
                        If CDec(recHist.FieldVal("Valor")) = 0 Then GoTo prox_hist_mes_ant
                        Dim f As New RelatorioTtx
                        f.FuncionarioId = RecEmps.FieldVal("FuncionarioID")
                        f.Evento = id_evento
                        f.Valor = recHist.FieldVal("Valor")
                        f.MesAno = strComptAnt
                        ' mEventos is still positioned on id_evento from the FindFirst above,
                        ' which Incidencia relies on.
                        f.Tipo = Incidencia(id_evento)
                        relatorio.Add(f)
prox_hist_mes_ant:
                        recHist.MoveNext()
                    Loop

                    recHist = MyApp.db.ExecuteDataSet(
                        String.Concat(
                            "SELECT * FROM HistFolha",
                            String.Format(" WHERE FuncionarioID={0}", id_func),
                            String.Format(" AND DataCalculo= {0}", DbHelper.DateTimeToDBString(MyApp.Competencia.Data)),
                            String.Format(" AND TipoFolha = {0}", 4)
                        ), True, Nothing
                    )
                    Do While Not recHist.EOF
                        id_evento = recHist.FieldVal("Codigo")
                        If id_evento = 1 Then GoTo prox_hist_mes_atual
                        If CDec(recHist.FieldVal("Valor")) = 0 Then GoTo prox_hist_mes_atual
                        mEventos.FindFirst(String.Format("Codigo = {0}", id_evento))
                        If mEventos.NoMatch Then GoTo prox_hist_mes_atual
                        If Val(mEventos.FieldVal("CodIncidIrrf")) < 10 Then GoTo prox_hist_mes_atual
                        Dim f As New RelatorioTtx
                        f.FuncionarioId = RecEmps.FieldVal("FuncionarioID")
                        f.Evento = id_evento
                        f.Valor = recHist.FieldVal("Valor")
                        f.MesAno = strCompet
                        f.Tipo = Incidencia(id_evento)
                        relatorio.Add(f)
prox_hist_mes_atual:
                        recHist.MoveNext()
                    Loop
                End If

                ' Férias pode ser paga no último dia de férias. Verificação histórico.
                recHist = MyApp.db.ExecuteDataSet(
                    String.Concat(
                        "SELECT * FROM HistFolha",
                        String.Format(" WHERE FuncionarioID={0}", id_func),
                        String.Format(" AND DataCalculo= {0}", DbHelper.DateTimeToDBString(ultMesFerPagto)),   ' Pegar data ultimo mês de férias pagto
                        String.Format(" AND TipoFolha = {0}", 7)
                    ), True, Nothing
                )
                Do While Not recHist.EOF
                    evt = recHist.FieldVal("Codigo")
                    If evt = 1 Then GoTo prox_hist_ferias
                    If CDec(recHist.FieldVal("Valor")) = 0 Then GoTo prox_hist_ferias
                    mEventos.FindFirst(String.Format("Codigo = {0}", evt))
                    If mEventos.NoMatch Then GoTo prox_hist_ferias
                    If Val(mEventos.FieldVal("CodIncidIrrf")) < 10 Then GoTo prox_hist_ferias
                    Dim f As New RelatorioTtx
                    f.FuncionarioId = RecEmps.FieldVal("FuncionarioID")
                    f.Evento = evt
                    f.Valor = recHist.FieldVal("Valor")
                    f.MesAno = strCompet
                    f.Tipo = Incidencia(evt)
                    relatorio.Add(f)
prox_hist_ferias:
                    recHist.MoveNext()
                Loop

                ' Se não tiver tire-folha ou funcionário demitido neste mês, verificar valores lançados na tela de folha.
                If (Not regCaixa) Or bNoTiraFolha Then
                    ' Rewinds because this recordset may be reused from an earlier pass; the same
                    ' rewind happens before the INSS/FGTS loop.
                    RecFolha.MoveFirst()
                    Do While Not RecFolha.EOF
                        evt = RecFolha.FieldVal("Codigo")
                        If evt = 1 Then GoTo prox_folha
                        If CDec(RecFolha.FieldVal("Valor")) = 0 Then GoTo prox_folha
                        If mblnIrrf = False Then GoTo prox_folha
                        mEventos.FindFirst(String.Format("Codigo = {0}", evt))
                        If mEventos.NoMatch Then GoTo prox_folha
                        If Val(mEventos.FieldVal("CodIncidIrrf")) < 10 Then GoTo prox_folha
                        Dim f As New RelatorioTtx
                        f.FuncionarioId = RecEmps.FieldVal("FuncionarioID")
                        f.Evento = evt
                        f.Valor = RecFolha.FieldVal("Valor")
                        f.MesAno = strCompet
                        f.Tipo = Incidencia(evt)
                        relatorio.Add(f)
prox_folha:
                        RecFolha.MoveNext()
                    Loop
                End If

            End If


            ' INSS and FGTS use the payroll-screen values plus TipoFolha 2 history. An event is
            ' kept when any selected tax has a positive incidence code for it.
            If mblnInss Or mblnFgts Then
                RecFolha.MoveFirst()
                Do While Not RecFolha.EOF
                    evt = RecFolha.FieldVal("Codigo")
                    Dim bImprimir As Boolean = False
                    If evt = 1 Then GoTo prox_folha_inss
                    If CDec(RecFolha.FieldVal("Valor")) = 0 Then GoTo prox_folha_inss

                    ' Unlike the IRRF loops, a missing event does not skip the row here; the
                    ' NoMatch checks below keep bImprimir False instead.
                    mEventos.FindFirst(String.Format("Codigo = {0}", evt))

                    If mblnInss Then
                        If Not mEventos.NoMatch AndAlso Val(mEventos.FieldVal("CodIncidContrPrevid")) > 0 Then bImprimir = True
                    End If

                    If mblnFgts Then
                        If Not mEventos.NoMatch AndAlso Val(mEventos.FieldVal("CodIncidFgts")) > 0 Then
                            bImprimir = True

                            ' INCIDENCIAS ESPECIAIS DA DTN 010/92 E POSTERIORES
                            Dim codIncid As Short = 1
                            If evt = 293 Then
                                ' AFASTAMENTO POR ACIDENTE DE TRABALHO
                                If Not FolhaHelper.DeveEnviarBaseFgts(RecEmps.FieldVal("Atividade"), RecEmps.FieldVal("CodMotAfast")) Then bImprimir = False
                                If codIncid > 0 Then bImprimir = False
                            End If

                            bImprimir = True

                        End If
                    End If

                    If bImprimir = False Then GoTo prox_folha_inss

                    Dim f As New RelatorioTtx
                    f.FuncionarioId = RecEmps.FieldVal("FuncionarioID")
                    f.Evento = evt
                    f.Valor = RecFolha.FieldVal("Valor")
                    f.MesAno = strCompet
                    f.Tipo = Incidencia(evt)
                    relatorio.Add(f)
prox_folha_inss:
                    RecFolha.MoveNext()
                Loop

                ' Verificar histórico de F1-7
                recF7 = MyApp.db.ExecuteDataSet(
                    String.Concat(
                        "SELECT * FROM HistFolha",
                        String.Format(" WHERE FuncionarioID={0}", id_func),
                        String.Format(" AND DataCalculo= {0}", DbHelper.DateToDBString(MyApp.Competencia.Data)),
                        String.Format(" AND TipoFolha = {0}", 2)
                    ), True, Nothing
                )

                Do While Not recF7.EOF
                    evt = recF7.FieldVal("Codigo")
                    Dim bImprimir As Boolean = False
                    If evt = 1 Then GoTo prox_hist7_folha_inss
                    If CDec(recF7.FieldVal("Valor")) = 0 Then GoTo prox_hist7_folha_inss

                    mEventos.FindFirst(String.Format("Codigo = {0}", evt))

                    If mblnInss Then
                        If Not mEventos.NoMatch AndAlso Val(mEventos.FieldVal("CodIncidContrPrevid")) > 0 Then bImprimir = True
                    End If

                    If mblnFgts Then
                        If Not mEventos.NoMatch AndAlso Val(mEventos.FieldVal("CodIncidFgts")) > 0 Then bImprimir = True
                    End If

                    If bImprimir = False Then GoTo prox_hist7_folha_inss
                    Dim f As New RelatorioTtx
                    f.FuncionarioId = RecEmps.FieldVal("FuncionarioID")
                    f.Evento = evt
                    f.Valor = recF7.FieldVal("Valor")
                    f.MesAno = strCompet
                    f.Tipo = Incidencia(evt)
                    relatorio.Add(f)
prox_hist7_folha_inss:
                    recF7.MoveNext()
                Loop

            End If
prox:
            RecEmps.MoveNext()
        Loop

        ' With no rows, the report opened above is never previewed; the wait cursor is released
        ' before leaving.
        If relatorio.Count = 0 Then
            RelatoriosHelper.MsgImpressaoVazia()
            MyApp.ReleaseWaitCursor(False)
            Exit Sub
        End If

        ' The name must match the table defined inside the .rpt file for the rows to bind.
        ch.SetTableDataSource("eSocial_FolhaIncidencias_ttx", relatorio)
        ' The report receives the three flags so it can show the columns for the chosen tax.
        ch.SetParameter("INSS", mblnInss)
        ch.SetParameter("IRRF", mblnIrrf)
        ch.SetParameter("FGTS", mblnFgts)

        ch.PreviewReport("Totalizadores da Folha", MyApp.MainForm)

        MyApp.ReleaseWaitCursor(False)

    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' The registration box is usable only when filtering by a single Matricula is selected.
    ''' </summary>
    Private Sub optMatricula_CheckedChanged(sender As Object, e As EventArgs) Handles optMatricula.CheckedChanged
        txtMatricula.Enabled = optMatricula.Checked
    End Sub
End Class
