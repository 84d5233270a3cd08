' Builds a report that puts the totals returned by eSocial, stored per employee and per code in
' EsocialMsgEventoRetorno, beside the amounts found in the payroll tables. btnOK_Click selects one
' row per returned event message for the chosen environment, competence and companies, ordered by
' employee, and sends each row to Verificar5001Bd, Verificar5002Bd or Verificar5003Bd according to
' the event type. Those readers label each returned code and pass it to GravarTtx, which asks
' CompararComFolha for the payroll amount, computes the difference and buffers a RelatorioTtx row
' for the current employee. Buffered rows move into the report list when the employee changes and
' once more after the loop, and that list feeds a Crystal report preview. The readers, GravarTtx
' and the comparison functions share module fields instead of parameters, so for each row they
' must run in that order.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped

''' <summary>
''' Form whose private fields carry state through one run: btnOK_Click sets the employee, event
''' label and tax type, the Verificar readers fill the amounts, and GravarTtx consumes the amounts
''' and zeroes them.
''' </summary>
Friend Class RelListaRetorno
    ''' <summary>
    ''' Set by CompararComFolha for the current employee on every recorded code below 1000, then
    ''' read by CompararEventoIRRFCaixa, so they hold valid values only inside that call chain.
    ''' </summary>
    Private mRescisao As Boolean
    Private mFerias As Boolean
    ''' <summary>
    ''' Employee of the return row being processed; every query in the readers and comparison
    ''' functions filters on it.
    ''' </summary>
    Private mFuncId As Integer
    ''' <summary>
    ''' Label copied into the Eventos column of each row GravarTtx records, until btnOK_Click sets
    ''' the next one.
    ''' </summary>
    Private mDescEvento As String
    ''' <summary>
    ''' Set to 1, 2 or 3 in btnOK_Click; CompararComFolha picks its INSS, IRRF or FGTS mapping from
    ''' it, as its own comments label those branches.
    ''' </summary>
    Private mTipoTributo As Byte
    ''' <summary>
    ''' Row label built by the readers. It is Nothing at the start of each return row and after each
    ''' GravarTtx, so a code the readers do not label leaves it empty and GravarTtx drops that row.
    ''' </summary>
    Private mTipoVerba As String
    ''' <summary>
    ''' Scratch amounts handed from the readers to GravarTtx. GravarTtx zeroes all three after each
    ''' call, including a dropped one, so a value never carries into the next code.
    ''' </summary>
    Private mValorBase As Decimal
    Private mValorDeducao As Decimal
    Private mValorRetencao As Decimal
    ''' <summary>
    ''' Periodicity of the message being processed, read from IndPeriodoApuracao. CompararEventoInss
    ''' and CompararEventoFgts read history sheets when it is Anual and the current payroll when it
    ''' is Mensal.
    ''' </summary>
    Private mIndPeriodoApuracaoEvento As FolhaHelper.IndApuracao
    ''' <summary>
    ''' Rows that will feed the report; btnOK_Click rebuilds this list on each click.
    ''' </summary>
    Private mFiltro As New List(Of RelatorioTtx)
    ''' <summary>
    ''' Rows of the current employee, held back until the employee changes so that the
    ''' only-differences option can keep or drop them as a group.
    ''' </summary>
    Private mFiltroFunc As New List(Of RelatorioTtx)
    ''' <summary>
    ''' Copy of the only-differences checkbox, plus the flag GravarTtx raises when any row of the
    ''' current employee has a non-zero difference.
    ''' </summary>
    Private mSomenteDiferenca As Boolean
    Private mTemDiferenca As Boolean

    ''' <summary>
    ''' One line of the report, handed as the data source of the report's "_ttx" table. Folha holds
    ''' the payroll amount and Diferenca the absolute gap; both stay zero for codes of 1000 or more.
    ''' </summary>
    Private Class RelatorioTtx
        Public FuncionarioId As Integer
        Public Eventos As String
        Public Tipo As String
        Public Bases As Decimal
        Public Deducoes As Decimal
        Public Retencao As Decimal
        Public Folha As Decimal
        Public Diferenca As Decimal
    End Class

    ''' <summary>
    ''' Opened in Load over the whole MonitorCodigos table and closed in FormClosed.
    ''' </summary>
    Private mMonC As IRecordset

    ''' <summary>
    ''' RelConferirIRRF sets these to run this check over the S-5002 (IRRF) returns only, under its
    ''' own report and title; Nothing in mEventosConferidos keeps every event listed in btnOK_Click.
    ''' </summary>
    Protected mEventosConferidos As String
    ''' <summary>
    ''' Report template name without ".rpt", also used to build the data table name
    ''' "&lt;name&gt;_ttx", and the preview title.
    ''' </summary>
    Protected mRelatorio As String = "eSocial_ConfTotalFolha"
    Protected mTitulo As String = "Conferência dos totalizadores da Folha"

    ''' <summary>
    ''' Closes the recordset opened in Load before the form is disposed.
    ''' </summary>
    Private Sub RelListaRetorno_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        mMonC.CloseRecordset()
        Dispose()
    End Sub

    ''' <summary>
    ''' Production is preselected, which makes btnOK_Click filter on Ambiente 1 unless the user
    ''' changes the option.
    ''' </summary>
    Private Sub RelListaRetorno_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mMonC = MyApp.db.ExecuteDataSet("SELECT * FROM MonitorCodigos", True, Nothing)
        optAmbienteProducao.Checked = True
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        MyApp.SetWaitCursor()

        Dim myHelper As New CrystalHelper
        ' Loads the template from the models folder and points its tables at the current database
        ' before any data is set.
        myHelper.OpenReport(MyApp.CombinarPastaModelos(mRelatorio & ".rpt"))
        myHelper.ChangeTablesLocation(MyApp.db.DatabasePathAndName, False)

        ' Environment code for the WHERE clause: 1 when the production option is checked,
        ' otherwise 2.
        Dim ambiente As Integer
        If optAmbienteProducao.Checked Then
            ambiente = 1
        Else
            ambiente = 2
        End If

        ' The fields keep their values between clicks on the same form, so the per-run state is
        ' reset here.
        mSomenteDiferenca = chkSomenteDiferenca.Checked
        mFiltro = New List(Of RelatorioTtx)
        mFiltroFunc.Clear()
        mTemDiferenca = False

        ' Alias of EsocialMsgEventoRetorno in the main query; both filters are built with it.
        Dim prefixo As String = "r"
        Dim filtroTipoEvento As String
        Dim filtroFuncionario As String

        ' Default event types to check. The list is typed as String, so each integer is stored in
        ' its string form.
        Dim listaEventos As New List(Of String)
        listaEventos.Add(1200)
        listaEventos.Add(1210)
        listaEventos.Add(2299)
        listaEventos.Add(2399)
        listaEventos.Add(5001)
        listaEventos.Add(5002)
        listaEventos.Add(5003)

        ' With the defaults this yields " AND r.TipoEvento IN
        ' (1200,1210,2299,2399,5001,5002,5003)". A caller-supplied list is inserted verbatim, so
        ' it has to be a comma-separated list of numbers.
        filtroTipoEvento = String.Format(" AND {0}.TipoEvento IN ({1})", prefixo, If(mEventosConferidos, String.Join(",", listaEventos)))

        ' --- Filtrar funcionários

        Dim selEmps As String = String.Join(",", MyApp.EmpregadorSelecionado.ListaEmpresasSelecionadas)
        ' When a registration number is given, it is resolved to one FuncionarioID within the
        ' selected companies. Otherwise filtroFuncionario stays Nothing, String.Concat adds
        ' nothing for it, and all employees are listed.
        If optMatricula.Checked Then
            Dim wEmpr As String = String.Format(" WHERE Empresa IN ({0})", selEmps)
            ' Employees with Atividade 3 are accepted only if their DataRescisao year-month passes
            ' the ">=" test against the competence. Every other activity passes through the True
            ' branch of IIf.
            Dim wDataRescFunc As String = String.Concat(
                    String.Format(" AND IIf(Atividade={0},", 3),
                    String.Format(" {0}, True)", DbHelper.AnoMesToDbString("DataRescisao", MyApp.Competencia.AnoMes, ">=")))
            ' Val reads the leading number of the text, so empty or non-numeric input becomes 0
            ' and is searched as registration 0.
            Dim filtroMatricula = String.Concat(
                   String.Format(" AND Matricula = {0}", CInt(Val(txtMatricula.Text)))
            )

            Dim sql1 As String = String.Concat(
                "SELECT FuncionarioID",
                " FROM Funcionarios",
                wEmpr,
                wDataRescFunc,
                filtroMatricula
            )

            ' Using disposes the lookup recordset whether or not an employee matched.
            Using rsFuncionario As AdoNetRecordset = MyApp.db.ExecuteDataSet(sql1, True, Nothing)

                Dim idFunc As Integer = 0
                ' With no matching employee, idFunc stays 0 and the main query filters on
                ' FuncionarioID = 0. Unless a return row has that id, the run ends with the
                ' nothing-to-print message.
                If Not rsFuncionario.EOF Then idFunc = rsFuncionario("FuncionarioID")

                filtroFuncionario = String.Format(" AND {0}.FuncionarioID = {1}", prefixo, idFunc)
            End Using
        End If

        ' Only returns of messages sent to the chosen environment, dated on the competence and
        ' belonging to employees of the selected companies are included. DISTINCT keeps one row
        ' per employee, event type and message, since the return table holds one row per TipoValor
        ' of a message. ORDER BY FuncionarioID is what the grouping in the loop relies on.
        Dim sql As String = String.Concat(
            "SELECT DISTINCT r.FuncionarioID, r.TipoEvento, r.IdEsocialMsgEvento, e.IndPeriodoApuracao",
            " FROM EsocialMsgEventos As e",
            " INNER JOIN (EsocialMsgEventoRetorno As r",
            " INNER JOIN Funcionarios AS f ON r.FuncionarioID = f.FuncionarioID)",
            " ON e.Id = r.IdEsocialMsgEvento",
            String.Format(" WHERE e.Ambiente = {0}", ambiente),
            String.Format(" AND r.DtCompetencia = {0}", DbHelper.DateToDBString(MyApp.Competencia.Data)),
            String.Format(" AND f.Empresa IN ({0})", selEmps),
            filtroTipoEvento,
            filtroFuncionario,
            " ORDER BY r.FuncionarioID, r.TipoEvento"
        )

        Dim rst As IRecordset = MyApp.db.ExecuteDataSet(sql, True, Nothing)

        ' Employee of the previous row. It starts at 0 and takes the first employee's id on the
        ' first row, so the first row never triggers a flush.
        Dim funcIdAnt As Integer
        Dim esocTpEv As EsocialTipoEvento
        Dim listaTiposEventos As New List(Of EsocialTipoEvento)

        ' Control-break loop: rows of one employee are recorded into mFiltroFunc and flushed into
        ' mFiltro when a different FuncionarioID appears.
        Do While Not rst.EOF
            mTipoVerba = Nothing

            mFuncId = rst.FieldVal("FuncionarioID")
            If funcIdAnt = 0 Then funcIdAnt = mFuncId
            ' Example with only-differences on: employee 10 has rows with differences 0 and 4.50,
            ' and employee 12 has only zeros. At the first row of 12, both rows of 10 are copied
            ' and the flag is reset. The rows of 12 are later discarded by Clear, or by the final
            ' check if 12 is the last employee.
            If mFuncId <> funcIdAnt Then
                If mSomenteDiferenca Then
                    If mTemDiferenca Then
                        mFiltro.AddRange(mFiltroFunc)
                        mTemDiferenca = False
                    End If
                Else
                    mFiltro.AddRange(mFiltroFunc)
                End If

                mFiltroFunc.Clear()
                funcIdAnt = mFuncId
            End If

            ' The periodicity goes into a field rather than a parameter because the comparison
            ' functions, several calls deeper, read it from there.
            esocTpEv = rst.FieldVal("TipoEvento")
            mIndPeriodoApuracaoEvento = rst.FieldVal("IndPeriodoApuracao") '' Verifica se é Mensal Ou Anual 
            Select Case esocTpEv
                ' InicioPeriodicos, S-2399 and S-2299 messages are checked twice against the same
                ' message id: first by the INSS reader with tax type 1, then by the FGTS reader
                ' with tax type 3. mDescEvento is rewritten between the two calls so that each row
                ' carries the right label.
                Case EsocialTipoEvento.InicioPeriodicos, EsocialTipoEvento.S2399, EsocialTipoEvento.S2299
                    ' Verificar INSS
                    mDescEvento = String.Format("{0}-INSS", Eventos.ObterNome(esocTpEv))
                    mTipoTributo = 1
                    ' Each reader gets only the message id; it takes the employee, event label and
                    ' tax type from the fields set just above.
                    Me.Verificar5001Bd(rst.FieldVal("IdEsocialMsgEvento"))
                    ' Verificar FGTS
                    mDescEvento = String.Format("{0}-FGTS", Eventos.ObterNome(esocTpEv))
                    mTipoTributo = 3
                    Me.Verificar5003Bd(rst.FieldVal("IdEsocialMsgEvento"))

                ' S-1210 returns are read with the S-5002 reader under the fixed label
                ' "S-1210-IRRF".
                Case EsocialTipoEvento.S1210
                    mDescEvento = "S-1210-IRRF"
                    mTipoTributo = 2
                    Me.Verificar5002Bd(rst.FieldVal("IdEsocialMsgEvento"))

                ' The totalizer events 5001, 5002 and 5003 each use their own reader with the
                ' matching tax type.
                Case EsocialTipoEvento.S5001

                    mDescEvento = String.Format("{0}-INSS", Eventos.ObterNome(esocTpEv))
                    mTipoTributo = 1
                    Me.Verificar5001Bd(rst.FieldVal("IdEsocialMsgEvento"))

                Case EsocialTipoEvento.S5002

                    mDescEvento = String.Format("{0}-IRRF", Eventos.ObterNome(esocTpEv))
                    mTipoTributo = 2
                    Me.Verificar5002Bd(rst.FieldVal("IdEsocialMsgEvento"))

                Case EsocialTipoEvento.S5003

                    mDescEvento = String.Format("{0}-FGTS", Eventos.ObterNome(esocTpEv))
                    mTipoTributo = 3
                    Me.Verificar5003Bd(rst.FieldVal("IdEsocialMsgEvento"))

                ' S1295 and S1299 rows, which appear only if mEventosConferidos lists them,
                ' produce no report rows.
                Case EsocialTipoEvento.S1295

                Case EsocialTipoEvento.S1299

            End Select

            rst.MoveNext()
        Loop
        ' After the loop, the last employee's rows are still in mFiltroFunc; the block below
        ' flushes them with the same rule used inside the loop.
        rst.CloseRecordset()

        '' Adiciona os dados se for para imprimir qualquer situação 
        '' - ainda que seja = 0
        If mSomenteDiferenca Then
            If mTemDiferenca Then mFiltro.AddRange(mFiltroFunc)
        Else
            mFiltro.AddRange(mFiltroFunc)
        End If

        ' An empty list means either that no return rows matched or that, with only-differences,
        ' no employee had a difference.
        If mFiltro.Count > 0 Then
            ' The table name is built from mRelatorio, so replacing the template name also changes
            ' the table name passed here.
            myHelper.SetTableDataSource(mRelatorio & "_ttx", mFiltro)
            myHelper.PreviewReport(mTitulo, MyApp.MainForm)
        Else
            MsgBox("Não há nada a ser impresso.")
        End If

        MyApp.ReleaseWaitCursor(False)
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click

        Me.Close()

    End Sub

    Private Sub optMatricula_CheckedChanged(sender As Object, e As EventArgs) Handles optMatricula.CheckedChanged
        ' The registration box is editable only while that option is chosen; btnOK_Click tests
        ' optMatricula itself, not the box state.
        txtMatricula.Enabled = optMatricula.Checked
    End Sub

    ''' <summary>
    ''' Reads every returned code of one message for the current employee and competence and turns
    ''' each code into a row through GravarTtx. Sorting by code length first puts six-digit codes
    ''' ahead of three-digit ones; within the same length the numeric order holds.
    ''' </summary>
    Private Sub Verificar5001Bd(idEsocialMsgEvento As Integer)
        Dim tipoCod As Integer
        Dim descTabelaEvento As String

        Dim sql As String = String.Concat(
                "SELECT * FROM EsocialMsgEventoRetorno",
                String.Format(" WHERE FuncionarioID = {0}", mFuncId),
                String.Format(" AND IdEsocialMsgEvento = {0}", idEsocialMsgEvento),
                String.Format(" AND DtCompetencia = {0}", DbHelper.DateToDBString(MyApp.Competencia.Data)),
                " ORDER BY Len(CStr(TipoValor)) DESC, TipoValor")
        Dim rs As AdoNetRecordset = MyApp.db.ExecuteDataSet(sql, True, Nothing)

        Do While Not rs.EOF
            tipoCod = rs("TipoValor")
            descTabelaEvento = Nothing

            Dim valor As Decimal = rs("Valor")
            Dim valorDesconto As Decimal = rs("ValorDesconto")

            ' Codes are split into three ranges; a code in none of them, such as 5, produces no
            ' row.
            Select Case tipoCod
                ' TIPO TRIBUTO 1
                Case 108000 To 110000

                    ' Six-digit codes are recorded as retention only. A code listed here gets its
                    ' description, and any other code gets an empty one; for example, 108201
                    ' becomes "108201-CP empregado/avulso (8%, 9%, 11%)". Being 1000 or more,
                    ' these codes are never compared with the payroll.
                    Select Case tipoCod

                        Case 108201
                            descTabelaEvento = "CP empregado/avulso (8%, 9%, 11%)"
                        Case 108202
                            descTabelaEvento = "CP empregado rural curto prazo (8%)"
                        Case 108203
                            descTabelaEvento = "CP empregado doméstico ou segurado especial (8%, 9%, 11%)"
                        Case 108204
                            descTabelaEvento = "CP segurado especial curto prazo (8%)"
                        Case 108221
                            descTabelaEvento = "CP empregado/avulso 13° salário (8%, 9%, 11%)"
                        Case 108222
                            descTabelaEvento = "CP empregado rural curto prazo 13° (8%)"
                        Case 108223
                            descTabelaEvento = "CP empregado doméstico ou segurado especial 13° (8%, 9%, 11%)"
                        Case 108224
                            descTabelaEvento = "CP segurado especial curto prazo 13° (8%)"
                        Case 109901
                            descTabelaEvento = "CP contribuinte individual (11%)"
                        Case 109902
                            descTabelaEvento = "CP contribuinte individual (20%)"
                    End Select

                    mTipoVerba = String.Format("{0}-{1}", tipoCod, descTabelaEvento)
                    mValorRetencao = valor
                    Me.GravarTtx(tipoCod, mTipoVerba, 0, 0, mValorRetencao)

                ' TIPO TRIBUTO 2
                Case 110 To 991

                    ' The first two digits choose the kind of amount and the third separates
                    ' monthly (0) from 13th (1). For example, 211 gives cod1 21 and cod2 1, the
                    ' label "21-INSS Desconto 13º" and a retention equal to Valor. The 110–991
                    ' range guarantees the three digits Substring needs.
                    Dim cod1 As Integer = tipoCod.ToString.Substring(0, 2)
                    Dim cod2 As Integer = tipoCod.ToString.Substring(2, 1)

                    ' Case Else still records the row, because the label is never empty here: 410
                    ' gives "41-" with Valor as the base.
                    Select Case cod1
                        Case 11
                            ' Base
                            mValorBase = valor
                            If cod2 = 0 Then
                                ' Mensal
                                descTabelaEvento = "INSS Base Mês"
                            Else
                                ' 13º
                                descTabelaEvento = "INSS Base 13º"
                            End If

                        Case 21
                            ' Desconto
                            mValorRetencao = valor
                            If cod2 = 0 Then
                                ' Mensal
                                descTabelaEvento = "INSS Desconto Mês"
                            Else
                                ' 13º
                                descTabelaEvento = "INSS Desconto 13º"
                            End If
                        Case 31
                            mValorBase = valor
                            descTabelaEvento = "Salário Família"
                        Case 32
                            mValorBase = valor
                            descTabelaEvento = "Salário Maternidade"
                        Case Else
                            mValorBase = valor
                            If cod2 = 1 Then descTabelaEvento = "(13º)"
                    End Select

                    mTipoVerba = String.Format("{0:00}-{1}", cod1, descTabelaEvento)
                    ' Whichever amount this row did not set is zero, because GravarTtx cleared it
                    ' after the previous code.
                    Me.GravarTtx(tipoCod, mTipoVerba, mValorBase, 0, mValorRetencao)

                ' Codes in this range are labelled by the bare code and report ValorDesconto, not
                ' Valor, as retention.
                Case 121000 To 123000
                    Me.GravarTtx(tipoCod, CStr(tipoCod), 0, 0, valorDesconto)
            End Select

            rs.MoveNext()
        Loop
        rs.CloseRecordset()
    End Sub

    ''' <summary>
    ''' Same reading loop as Verificar5001Bd, applied to IRRF codes. Two-digit codes become base,
    ''' retention or deduction rows that are compared with the payroll. Codes from 47000 to 357000
    ''' become retention rows taken from ValorDesconto.
    ''' </summary>
    Private Sub Verificar5002Bd(idEsocialMsgEvento As Integer)
        Dim tipoCod As Integer
        Dim descTabelaEvento As String

        Dim sql As String = String.Concat(
                "SELECT * FROM EsocialMsgEventoRetorno",
                String.Format(" WHERE FuncionarioID = {0}", mFuncId),
                String.Format(" AND IdEsocialMsgEvento = {0}", idEsocialMsgEvento),
                String.Format(" AND DtCompetencia = {0}", DbHelper.DateToDBString(MyApp.Competencia.Data)),
                " ORDER BY Len(CStr(TipoValor)) DESC, TipoValor")
        Dim rs As AdoNetRecordset = MyApp.db.ExecuteDataSet(sql, True, Nothing)

        Do While Not rs.EOF
            tipoCod = rs("TipoValor")
            descTabelaEvento = Nothing

            Dim valor As Decimal = rs("Valor")
            Dim valorDesconto As Decimal = rs("ValorDesconto")

            Select Case tipoCod
                ' Only codes with a description get a label. Codes such as 15, 35, 44 or 48 leave
                ' mTipoVerba Nothing, so GravarTtx drops them and zeroes the amount just stored.
                Case 0 To 99

                    Select Case tipoCod
                        ' TIPO TRIBUTO 3
                        Case 11 To 15 ' Bases
                            mValorBase = valor
                            Select Case tipoCod
                                Case 11
                                    descTabelaEvento = "IRRF Base Mês"
                                Case 12
                                    descTabelaEvento = "IRRF Base 13º Salário"
                                Case 13
                                    descTabelaEvento = "IRRF Base Férias"
                                Case 14
                                    descTabelaEvento = "IRRF Base PLR"
                            End Select

                        Case 31 To 35 ' IRRF Retido
                            mValorRetencao = valor
                            Select Case tipoCod
                                Case 31
                                    descTabelaEvento = "IRRF Desconto Mês"
                                Case 32
                                    descTabelaEvento = "IRRF Desconto 13º Salário"
                                Case 33
                                    descTabelaEvento = "IRRF Desconto Férias"
                                Case 34
                                    descTabelaEvento = "IRRF Desconto PLR"
                            End Select

                        Case 41 To 64 ' Deduções
                            mValorDeducao = valor
                            Select Case tipoCod
                                Case 41
                                    descTabelaEvento = "IRRF Dedução INSS"
                                Case 42
                                    descTabelaEvento = "IRRF Dedução INSS 13º Salário"
                                Case 43
                                    descTabelaEvento = "IRRF Dedução INSS Férias"
                                Case 46
                                    descTabelaEvento = "IRRF Prev Privada Salário"
                                Case 47
                                    descTabelaEvento = "IRRF Prev Privada 13º Salário"
                                Case 51
                                    descTabelaEvento = "IRRF Pensão Alimentícia-Salário"
                                Case 52
                                    descTabelaEvento = "IRRF Pensão Alimentícia-13º Salário"
                                Case 53
                                    descTabelaEvento = "IRRF Pensão Alimentícia-Férias"
                            End Select
                    End Select

                    If Not String.IsNullOrEmpty(descTabelaEvento) Then mTipoVerba = String.Format("{0:00}-{1}", tipoCod, descTabelaEvento)
                    Me.GravarTtx(tipoCod, mTipoVerba, mValorBase, mValorDeducao, mValorRetencao)

                ' The six-digit format pads the code, so 56107 becomes "056107-IRRF Trabalho
                ' Assalariado". An unlisted code in the range still gets a row with an empty
                ' description.
                Case 47000 To 357000
                    Select Case tipoCod
                        Case 47301
                            descTabelaEvento = "Renda e Proventos de Qualquer Natureza"
                        Case 56107
                            descTabelaEvento = "IRRF Trabalho Assalariado"
                        Case 56108
                            descTabelaEvento = "IRRF Empregado Doméstico"
                        Case 56109
                            descTabelaEvento = "IRRF Empregado Doméstico 13º Rescisão"
                        Case 56110
                            descTabelaEvento = "IRRF Empregado doméstico 13º"
                        Case 56111
                            descTabelaEvento = "IRRF Trabalhador Rural"
                        Case 56112
                            descTabelaEvento = "IRRF Trabalhador Rural 13°"
                        Case 56113
                            descTabelaEvento = "IRRF Trabalhador Rural 13° Rescisão"
                        Case 58806
                            descTabelaEvento = "IRRF Trabalho sem vínculo empregatício"
                        Case 61001
                            descTabelaEvento = "IRRF Transporte rodoviário internacional de carga"
                        Case 353301
                            descTabelaEvento = "Previdência Pública - Aposentadoria, Reserva, Reforma, Pensão"
                        Case 356201
                            descTabelaEvento = "IRRF PLR"
                    End Select
                    mTipoVerba = String.Format("{0:000000}-{1}", tipoCod, descTabelaEvento)
                    ' Retention here comes from ValorDesconto. Because the code is 1000 or more,
                    ' GravarTtx leaves Folha and Diferenca at zero.
                    mValorRetencao = valorDesconto
                    Me.GravarTtx(tipoCod, mTipoVerba, 0, 0, mValorRetencao)
            End Select

            rs.MoveNext()
        Loop
        rs.CloseRecordset()
    End Sub

    ''' <summary>
    ''' Reads the FGTS codes of one message in code order: 11–32 and 91 become bases, 51–72 become
    ''' deposits, and every other code is ignored. Unlisted codes inside the ranges, such as 19 or
    ''' 59, still produce a row labelled with the code and an empty description.
    ''' </summary>
    Private Sub Verificar5003Bd(idEsocialMsgEvento As Integer)
        Dim tipoCod As Integer
        Dim descTabelaEvento As String

        Dim sql As String = String.Concat(
                "SELECT * FROM EsocialMsgEventoRetorno",
                String.Format(" WHERE FuncionarioID = {0}", mFuncId),
                String.Format(" AND IdEsocialMsgEvento = {0}", idEsocialMsgEvento),
                String.Format(" AND DtCompetencia = {0}", DbHelper.DateToDBString(MyApp.Competencia.Data)),
                " ORDER BY TipoValor")
        Dim rs As AdoNetRecordset = MyApp.db.ExecuteDataSet(sql, True, Nothing)

        Do While Not rs.EOF
            tipoCod = rs("TipoValor")
            descTabelaEvento = Nothing

            Dim valor As Decimal = rs("Valor")

            Select Case tipoCod
                ' Bases do FGTS
                Case 11 To 32, 91
                    ' Bases are recorded with no deduction or retention, so their difference is
                    ' the payroll amount minus the base alone.
                    mValorBase = valor
                    Select Case tipoCod
                        Case 11
                            descTabelaEvento = "Base de Cálculo do FGTS"
                        Case 12
                            descTabelaEvento = "Base de Cálculo do FGTS 13° Salário"
                        Case 13
                            descTabelaEvento = "Base de Cálculo do FGTS Dissídio"
                        Case 14
                            descTabelaEvento = "Base de Cálculo do FGTS Dissídio 13º Salário"
                        Case 15
                            descTabelaEvento = "Base de Cálculo do FGTS - Aprendiz"
                        Case 16
                            descTabelaEvento = "Base de Cálculo do FGTS 13° Salário - Aprendiz"
                        Case 17
                            descTabelaEvento = "Base de Cálculo do FGTS Dissídio - Aprendiz"
                        Case 18
                            descTabelaEvento = "Base de Cálculo do FGTS Dissídio 13º Salário - Aprendiz"
                        Case 21
                            descTabelaEvento = "Base de Cálculo do FGTS Rescisório"
                        Case 22
                            descTabelaEvento = "Base de Cálculo do FGTS Rescisório - 13° Salário"
                        Case 23
                            descTabelaEvento = "Base de Cálculo do FGTS Rescisório - Aviso Prévio"
                        Case 24
                            descTabelaEvento = "Base de Cálculo do FGTS Rescisório - Dissídio"
                        Case 25
                            descTabelaEvento = "Base de Cálculo do FGTS Rescisório - Dissídio 13º Salário"
                        Case 26
                            descTabelaEvento = "Base de Cálculo do FGTS Rescisório - Dissídio Aviso Prévio"
                        Case 27
                            descTabelaEvento = "Base de Cálculo do FGTS Rescisório - Aprendiz"
                        Case 28
                            descTabelaEvento = "Base de Cálculo do FGTS Rescisório - 13° Salário Aprendiz"
                        Case 29
                            descTabelaEvento = "Base de Cálculo do FGTS Rescisório - Aviso Prévio Aprendiz"
                        Case 30
                            descTabelaEvento = "Base de Cálculo do FGTS Rescisório - Dissídio Aprendiz"
                        Case 31
                            descTabelaEvento = "Base de Cálculo do FGTS Rescisório - Dissídio 13° Salário Aprendiz"
                        Case 32
                            descTabelaEvento = "Base de Cálculo do FGTS Rescisório - Dissídio Aviso Prévio Aprendiz"
                        Case 91
                            descTabelaEvento = "Incidência suspensa em decorrência de decisão judicial"
                    End Select

                    mTipoVerba = String.Format("{0:00}-{1}", tipoCod, descTabelaEvento)
                    Me.GravarTtx(tipoCod, mTipoVerba, mValorBase, 0, 0)

                Case 51 To 72 ' Depósitos do FGTS
                    ' Deposits go to the retention column; CompararComFolha recomputes them from
                    ' the payroll base times the employee's FGTS rate.
                    mValorRetencao = valor
                    Select Case tipoCod
                        Case 51
                            descTabelaEvento = "Depósito do FGTS"
                        Case 52
                            descTabelaEvento = "Depósito do FGTS 13° Salário"
                        Case 53
                            descTabelaEvento = "Depósito do FGTS Dissídio"
                        Case 54
                            descTabelaEvento = "Depósito do FGTS Dissídio 13º Salário"
                        Case 55
                            descTabelaEvento = "Depósito do FGTS - Aprendiz"
                        Case 56
                            descTabelaEvento = "Depósito do FGTS 13° Salário - Aprendiz"
                        Case 57
                            descTabelaEvento = "Depósito do FGTS Dissídio - Aprendiz"
                        Case 58
                            descTabelaEvento = "Depósito do FGTS Dissídio 13º Salário - Aprendiz"
                        Case 61
                            descTabelaEvento = "Depósito do FGTS Rescisório"
                        Case 62
                            descTabelaEvento = "Depósito do FGTS Rescisório - 13° Salário"
                        Case 63
                            descTabelaEvento = "Depósito do FGTS Rescisório - Aviso Prévio"
                        Case 64
                            descTabelaEvento = "Depósito do FGTS Rescisório - Dissídio"
                        Case 65
                            descTabelaEvento = "Depósito do FGTS Rescisório - Dissídio 13º Salário"
                        Case 66
                            descTabelaEvento = "Depósito do FGTS Rescisório - Dissídio Aviso Prévio"
                        Case 67
                            descTabelaEvento = "Depósito do FGTS Rescisório - Aprendiz"
                        Case 68
                            descTabelaEvento = "Depósito do FGTS Rescisório - 13° Salário Aprendiz"
                        Case 69
                            descTabelaEvento = "Depósito do FGTS Rescisório - Aviso Prévio Aprendiz"
                        Case 70
                            descTabelaEvento = "Depósito do FGTS Rescisório - Dissídio Aprendiz"
                        Case 71
                            descTabelaEvento = "Depósito do FGTS Rescisório - Dissídio 13° Salário Aprendiz"
                        Case 72
                            descTabelaEvento = "Depósito do FGTS Rescisório - Dissídio Aviso Prévio Aprendiz"
                    End Select
                    mTipoVerba = String.Format("{0:00}-{1}", tipoCod, descTabelaEvento)
                    Me.GravarTtx(tipoCod, mTipoVerba, 0, 0, mValorRetencao)

            End Select

            rs.MoveNext()
        Loop
        rs.CloseRecordset()
    End Sub

    ''' <summary>
    ''' Builds one report row from the current module state plus the given amounts and buffers it
    ''' for the current employee. The difference is the absolute gap between the payroll amount and
    ''' the sum of base, deduction and retention, computed only for codes below 1000. For example,
    ''' IRRF code 31 with a retention of 150.00 against a payroll total of 145.50 gives 4.50.
    ''' </summary>
    Private Sub GravarTtx(tipoValor As Integer, tipoVerba As String, valorBase As Decimal, valorDeducao As Decimal, valorRetencao As Decimal)

        ' A row without a label is dropped, and the module values are cleared.
        If String.IsNullOrEmpty(tipoVerba) Then
            mValorBase = 0
            mValorDeducao = 0
            mValorRetencao = 0
            Exit Sub
        End If

        ' Both start at zero, so codes of 1000 or more are reported with Folha and Diferenca at
        ' zero.
        Dim valorFolha, diferenca As Decimal
        Dim rel As New RelatorioTtx

        rel.FuncionarioId = mFuncId
        rel.Eventos = mDescEvento
        rel.Tipo = tipoVerba
        rel.Bases = valorBase
        rel.Deducoes = valorDeducao
        rel.Retencao = valorRetencao

        ' Comparar com folha se o tipoValor é menor que 1000
        If tipoValor < 1000 Then Me.CompararComFolha(tipoValor, valorFolha)

        ' valorFolha was filled through the ByRef parameter of CompararComFolha, which also
        ' refreshes mRescisao and mFerias for this employee as a side effect.
        rel.Folha = valorFolha

        '' Calcular diferença
        If tipoValor < 1000 Then diferenca = Math.Abs(valorFolha - (valorBase + valorDeducao + valorRetencao))

        rel.Diferenca = diferenca

        ' Zerar as variáveis
        mTipoVerba = Nothing
        mValorBase = 0
        mValorDeducao = 0
        mValorRetencao = 0

        '' Se é pra imprimir somente diferença então
        '' - marcar que tem diferença 
        If mSomenteDiferenca = True And diferenca <> 0 Then
            ' The row is added whether or not it differs; the flag only decides, at the employee
            ' change, whether the whole group is kept.
            mTemDiferenca = True
        End If

        mFiltroFunc.Add(rel)

    End Sub

    ''' <summary>
    ''' Finds the payroll figure that matches one returned code for the current employee and
    ''' mTipoTributo. It first loads the employee's FGTS rate and company, the company's RegCaixa
    ''' flag, and whether the competence holds a rescission or a vacation payment. It then maps the
    ''' code to one of the payroll queries below. A code with no mapping leaves valorFolha at 0, so
    ''' its difference equals the returned amounts.
    ''' </summary>
    Private Sub CompararComFolha(tipoValor As Integer, ByRef valorFolha As Decimal)
        valorFolha = 0

        ' Filtros
        Dim sqlWrescFunc As String
        Dim sqlFer As String

        Dim fgtsPerc As Decimal
        Dim percFgtsFunc As Double

        Dim empresaCaixa As Boolean

        Dim sqlFunc As String = String.Concat(
                "SELECT Empresa, PercentualFGTS FROM Funcionarios",
                String.Format(" WHERE FuncionarioID = {0}", mFuncId))
        Dim funcs As AdoNetRecordset = MyApp.db.ExecuteDataSet(sqlFunc, True, Nothing)

        ' A positive PercentualFGTS is read as a percentage, so 2 becomes 0.02; zero or a negative
        ' value falls back to 0.08.
        percFgtsFunc = Val(funcs("PercentualFGTS"))
        If percFgtsFunc > 0 Then
            fgtsPerc = percFgtsFunc / 100
        Else
            fgtsPerc = 0.08D
        End If

        Dim sqlEmp As String = String.Concat(
                "SELECT RegCaixa FROM Empresas",
                String.Format(" WHERE Empresa = {0}", funcs("Empresa")))

        Dim empresas As AdoNetRecordset = MyApp.db.ExecuteDataSet(sqlEmp, True, Nothing)
        ' RegCaixa selects the IRRF functions that read the previous competence's monthly sheet.
        empresaCaixa = empresas("RegCaixa")

        sqlWrescFunc = String.Concat(
                "SELECT Atividade, DataRescisao FROM Funcionarios",
                String.Format(" WHERE FuncionarioID = {0}", mFuncId),
                String.Format(" AND Atividade={0}", 3),
                String.Format(" AND {0}", DbHelper.AnoMesToDbString("DataRescisao", MyApp.Competencia.AnoMes, "=")))

        Dim wrescs As AdoNetRecordset = MyApp.db.ExecuteDataSet(sqlWrescFunc, True, Nothing)
        ' A rescission counts only for Atividade 3 with a DataRescisao that passes the "="
        ' year-month test against the competence. The flag is stored in a field because
        ' CompararEventoIRRFCaixa reads it later.
        mRescisao = wrescs.RecordCount > 0

        ' Tem Ferias?
        sqlFer = String.Concat(
                "SELECT UltPerFerPagto, UltPerFerIni FROM FuncionarioFerias",
                String.Format(" WHERE FuncionarioID = {0}", mFuncId),
                String.Format(" AND {0}", DbHelper.AnoMesToDbString("UltPerFerPagto", MyApp.Competencia.AnoMes, "=")))

        Dim ferias As AdoNetRecordset = MyApp.db.ExecuteDataSet(sqlFer, True, Nothing)
        ' A vacation counts when the last vacation payment passes the same year-month test. Its
        ' start month, through DataHora.DiaUm, becomes the competence used for the vacation IRRF
        ' codes; without a vacation, the current competence is used.
        mFerias = ferias.RecordCount > 0

        Dim CompAtual As DateTime = MyApp.Competencia.Data
        Dim CompFeriasInicio As DateTime

        ' CompFerias minima
        If ferias.RecordCount > 0 Then
            CompFeriasInicio = DataHora.DiaUm(ferias("UltPerFerIni"))
        Else
            CompFeriasInicio = MyApp.Competencia.Data
        End If
        funcs.CloseRecordset()
        empresas.CloseRecordset()
        wrescs.CloseRecordset()
        ferias.CloseRecordset()

        ' INSS example: code 110 sums the payroll events whose CodIncidContrPrevid is 11 or 21,
        ' and code 111 sums those with 12.
        Select Case mTipoTributo
            Case 1  ' Previdenciária
                Select Case tipoValor

                    Case 110 ' Base de calculo
                        valorFolha = CompararEventoInss(codIncidLista:="11,21")
                    Case 111 ' Base 13
                        valorFolha = CompararEventoInss(codIncidLista:="12")
                    Case 210
                        valorFolha = CompararEventoInss("31")
                    Case 211
                        valorFolha = CompararEventoInss("32")
                    Case 310
                        valorFolha = CompararEventoInss("51")
                    Case 320
                        valorFolha = CompararEventoInss("21")
                    Case 321
                        valorFolha = CompararEventoInss("22")
                End Select

            Case 2  ' IRRF
                Select Case tipoValor
                    ' Monthly IRRF codes read the current payroll. For RegCaixa companies they
                    ' instead read the previous competence's sheet plus the current type-4 sheet,
                    ' through CompararEventoIRRFCaixa.
                    Case 11, 31, 41
                        ' Empresas com RegCaixa = true usam a competência anterior
                        If empresaCaixa Then
                            valorFolha = Me.CompararEventoIRRFCaixa(tipoValor:=tipoValor)
                        Else
                            valorFolha = Me.CompararEventoIRRFCompetencia(tipoValor:=tipoValor)
                        End If
                    Case 51
                        ' Empresas com RegCaixa = true usam a competência anterior
                        If empresaCaixa Then
                            valorFolha = Me.CompararEventoIRRFCaixa(tipoValor:=tipoValor)
                        Else
                            valorFolha = Me.CompararEventoIRRFCompetencia(tipoValor:=tipoValor)
                        End If

                    ' 13th-salary codes add the type-6 and type-2 history sheets of the current
                    ' competence for the same incidence code.
                    Case 12, 32, 42, 47, 52
                        ' 13° e IRSS 13° rescisão
                        valorFolha = Me.CompararEventoIRRF(competencia:=CompAtual, tpFolha:=6, tipoValor:=tipoValor)

                        ' Parcela complementar de 13 Salário
                        valorFolha += Me.CompararEventoIRRF(competencia:=CompAtual, tpFolha:=2, tipoValor:=tipoValor)

                    ' Vacation codes read the sheet dated on the vacation start competence: type 6
                    ' when a rescission falls in this month, type 7 otherwise.
                    Case 13, 33, 43, 53
                        ' Férias (33) e IRSS Férias (43)
                        If mRescisao Then
                            valorFolha = Me.CompararEventoIRRF(competencia:=CompFeriasInicio, tpFolha:=6, tipoValor:=tipoValor)
                        Else
                            valorFolha = Me.CompararEventoIRRF(competencia:=CompFeriasInicio, tpFolha:=7, tipoValor:=tipoValor)
                        End If

                    ' PLR codes read the type-5 sheet of this competence. For RegCaixa companies
                    ' that value is replaced, not increased, by the type-1 sheet of the previous
                    ' competence.
                    Case 14, 34
                        ' PLR (14) E IRRF PLR (34)
                        valorFolha = Me.CompararEventoIRRF(competencia:=CompAtual, tpFolha:=5, tipoValor:=tipoValor)

                        If empresaCaixa Then valorFolha = CompararEventoIRRF(competencia:=MyApp.CompetenciaAnterior.Data, tpFolha:=1, tipoValor:=tipoValor)

                    ' The codes from 35 to 50 listed here have no mapping and leave valorFolha at
                    ' 0.
                    Case 35 ' Não tem evento parametrizado como 8763 - IR Férias Antecipado a menor

                    Case 36 ' Não tem evento parametrizado como 2135 - Desconto Duplicidade IRRF Férias

                    Case 37 ' Não tem evento parametrizado como 8751 - IRRF Ajuste Férias Maior
                    Case 38 ' Não tem evento parametrizado como 8752 - IRRF Ajuste Férias Menor
                    Case 39 ' Não tem evento parametrizado como 9004 - IRRF parcelamento Antecipado Férias Maior
                    Case 40 ' Não tem evento parametrizado como 9005 - IRRF parcelamento Antecipado Férias Menor
                    Case 48 ' Não tem evento parametrizado como 8767 - IRRF PLR Antecipado a maior
                    Case 49 ' Não tem evento parametrizado como 8768 - IRRF PLR Antecipado a menor
                    Case 50 ' Não tem evento parametrizado como 9013 - IRRF Parcelamento Antecipado PLR Maior
                End Select


            Case 3  ' FGTS

                ' The FGTS base codes of the return are grouped onto three payroll incidence
                ' codes: plain bases onto 11, 13th bases onto 12 and notice-period bases onto 21.
                Select Case tipoValor
                    Case 11, 13, 15, 17, 21, 24, 27, 30
                        ' Base de FGTS Folha --> 11
                        valorFolha = CompararEventoFgts(11)
                    Case 12, 14, 16, 18, 22, 25, 28, 31
                        ' Base de FGTS 13° --> 12
                        valorFolha = CompararEventoFgts(12)
                    Case 23, 26, 29, 32
                        ' Aviso Prévio --> 21
                        valorFolha = CompararEventoFgts(21)
                    ' Deposits are compared with the mapped payroll base times the rate. For
                    ' example, a base of 2500.55 at 0.08 gives 200.044 before Edicao.TruncarCasas
                    ' is applied with 2 places.
                    Case 51, 53, 55, 57, 61, 64, 67, 70
                        ' FGTS Folha --> 11
                        valorFolha = Edicao.TruncarCasas(CompararEventoFgts(tipoValor:=11) * fgtsPerc, 2)
                    Case 52, 54, 56, 58, 62, 65, 68, 71
                        ' FGTS 13° Salário --> 12
                        valorFolha = Edicao.TruncarCasas(CompararEventoFgts(tipoValor:=12) * fgtsPerc, 2)
                    Case 63, 66, 69, 72
                        ' FGTS Rescisório Aviso Prévio Indenizado --> 21
                        valorFolha = Edicao.TruncarCasas(CompararEventoFgts(tipoValor:=21) * fgtsPerc, 2)
                End Select

        End Select
    End Sub

    ''' <summary>
    ''' Sums the payroll events whose numeric CodIncidContrPrevid is in the given comma list. Annual
    ''' messages use history sheet type 2 of the competence; monthly messages use the current
    ''' FuncionarioFolha. Event codes 160 to 269 are subtracted and the absolute total is returned,
    ''' so 3000 from code 10 and 200 from code 180 give 2800. Any other periodicity returns 0.
    ''' </summary>
    Private Function CompararEventoInss(codIncidLista As String) As Decimal
        Dim ncod As Integer
        Dim valor As Decimal
        Dim fator As Integer

        ' Como a folha está gravando descontos com valores positivos então trocar para negativos para poder comparar com esocial
        ' A não ser que o evento seja 1 valor oculto para Dezembro de 13° Adiantamento

        If mIndPeriodoApuracaoEvento = FolhaHelper.IndApuracao.Anual Then
            ' Eventos anuais
            Dim sql1 As String = String.Concat(
            "SELECT hf.Codigo, hf.Valor",
            " FROM HistFolha AS hf",
            " INNER JOIN Eventos AS e ON hf.Codigo = e.Codigo",
            String.Format(" WHERE hf.FuncionarioID = {0}", mFuncId),
            String.Format(" AND hf.DataCalculo = {0}", DbHelper.DateToDBString(MyApp.Competencia.Data)),
            String.Format(" AND hf.TipoFolha = {0}", 2),
            String.Format(" AND Val(e.CodIncidContrPrevid) IN ({0})", codIncidLista)
            )

            ' In the annual branch, event 1 and zero values are skipped before the sign is
            ' applied.
            Dim rst1 As AdoNetRecordset = MyApp.db.ExecuteDataSet(sql1, True, Nothing)
            Do While Not rst1.EOF
                ncod = rst1("Codigo")
                If ncod = 1 Then   '  Evento 1 - Oculto com valor negativo que zera a base de 13° Adiantamento
                    ' Pular base de 13° adiantamento
                Else
                    If CDec(rst1("Valor")) = 0 Then GoTo pularInss1
                    If ncod >= 160 AndAlso ncod <= 269 Then
                        fator = -1
                    Else
                        fator = 1
                    End If
                    valor = valor + CDec(rst1("Valor")) * fator
                End If
pularInss1:
                rst1.MoveNext()
            Loop
            rst1.CloseRecordset()
        End If

        ' The monthly branch has no date filter on FuncionarioFolha and does not skip event 1.
        If mIndPeriodoApuracaoEvento = FolhaHelper.IndApuracao.Mensal Then
            'unica folha mensal
            Dim sql1 As String = String.Concat(
                "SELECT ff.Codigo, ff.Valor",
                " FROM FuncionarioFolha AS ff",
                " INNER JOIN Eventos AS e ON ff.Codigo = e.Codigo",
                String.Format(" WHERE ff.FuncionarioID = {0}", mFuncId),
                String.Format(" AND Val(e.CodIncidContrPrevid) IN ({0})", codIncidLista)
            )
            Dim rst1 As AdoNetRecordset = MyApp.db.ExecuteDataSet(sql1, True, Nothing)
            Do While Not rst1.EOF
                ncod = rst1("Codigo")
                If ncod >= 160 And ncod <= 269 Then
                    fator = -1
                Else
                    fator = 1
                End If
                valor = valor + CDec(rst1("Valor")) * fator
                rst1.MoveNext()
            Loop
            rst1.CloseRecordset()
        End If

        Return Math.Abs(valor)
    End Function

    ''' <summary>
    ''' Sums the values of one history sheet (employee, date, sheet type) whose event has a
    ''' CodIncidIrrf numerically equal to tipoValor. The whole Eventos table is loaded once and
    ''' searched with FindFirst for each row. Events absent from that table, event 1 and zero values
    ''' are skipped. No sign is applied, and the raw sum is returned.
    ''' </summary>
    Private Function CompararEventoIRRF(competencia As Date, tpFolha As Integer, tipoValor As Integer) As Decimal
        Dim rst1 As IRecordset
        Dim rst2 As AdoNetRecordset
        Dim ncod As Integer
        Dim valor As Decimal

        rst2 = MyApp.db.ExecuteDataSet("SELECT * FROM Eventos ORDER BY Codigo", True, Nothing)

        rst1 = MyApp.db.ExecuteDataSet(String.Concat(
             "SELECT * FROM HistFolha",
             String.Format(" WHERE FuncionarioID={0}", mFuncId),
              String.Format(" And DataCalculo= {0}", DbHelper.DateToDBString(competencia)),
              String.Format(" And TipoFolha = {0}", tpFolha)), True, Nothing)

        Do While Not rst1.EOF
            ' Codigo is converted with CShort, so a code above 32767 raises an overflow.
            ncod = CShort(rst1.FieldVal("Codigo"))
            If ncod = 1 Then   '  Evento 1 - Oculto com valor negativo que zera a base de 13° Adiantamento
                ' Pular base de 13° adiantamento
            Else
                If CDec(rst1.FieldVal("Valor")) = 0 Then GoTo pularIRRF
                rst2.FindFirst(String.Format("Codigo = {0}", ncod))
                If Not rst2.NoMatch Then
                    If Val(rst2("CodIncidIrrf")) = tipoValor Then
                        valor = valor + CDec(rst1.FieldVal("Valor"))
                    End If
                End If
            End If
pularIRRF:
            rst1.MoveNext()
        Loop
        rst1.CloseRecordset()
        rst2.CloseRecordset()

        Return valor
    End Function

    ''' <summary>
    ''' IRRF total for RegCaixa companies, accumulated over up to three sheets. These are type 1 of
    ''' the previous competence, type 4 of the current one and, when CompararComFolha found a
    ''' rescission or vacation this month, type 6 or 7 of the previous competence. Events are
    ''' matched on CodIncidIrrf as in CompararEventoIRRF.
    ''' </summary>
    Private Function CompararEventoIRRFCaixa(tipoValor As Integer) As Decimal
        Dim rst1 As IRecordset
        Dim rst2 As AdoNetRecordset
        Dim ncod As Integer
        Dim valor As Decimal
        Dim fator As Integer = 1 ' Sempre Positivo


        rst2 = MyApp.db.ExecuteDataSet("SELECT * FROM Eventos ORDER BY Codigo", True, Nothing)

        rst1 = MyApp.db.ExecuteDataSet(String.Concat(
                "SELECT * FROM HistFolha",
                String.Format(" WHERE FuncionarioID={0}", mFuncId),
                String.Format(" And DataCalculo= {0}", DbHelper.DateToDBString(MyApp.CompetenciaAnterior.Data)),
                String.Format(" And TipoFolha = {0}", 1)), True, Nothing)


        Do While Not rst1.EOF
            ncod = CShort(rst1.FieldVal("Codigo"))
            If ncod = 1 Then   '  Evento 1 - Oculto com valor negativo que zera a base de 13° Adiantamento
                ' Pular base de 13° adiantamento
            Else
                If CDec(rst1.FieldVal("Valor")) = 0 Then GoTo pularIRRFCaixa
                rst2.FindFirst(String.Format("Codigo = {0}", ncod))
                If Not rst2.NoMatch Then
                    If Val(rst2("CodIncidIrrf")) = tipoValor Then
                        ' -- Para DIRF Se Retenção Reter como Positivo / Se Base Reter como Negativo
                        If tipoValor <= 15 Then
                            If ncod >= 160 And ncod <= 269 Then
                                fator = -1
                            Else
                                fator = 1
                            End If
                        End If
                        valor = valor + CDec(rst1.FieldVal("Valor")) * fator
                    End If
                End If
            End If
pularIRRFCaixa:
            rst1.MoveNext()
        Loop
        rst1.CloseRecordset()

        rst1 = MyApp.db.ExecuteDataSet(String.Concat(
             "SELECT * FROM HistFolha",
             String.Format(" WHERE FuncionarioID={0}", mFuncId),
              String.Format(" And DataCalculo= {0}", DbHelper.DateToDBString(MyApp.Competencia.Data)),
              String.Format(" And TipoFolha = {0}", 4)), True, Nothing)

        Do While Not rst1.EOF
            ncod = CShort(rst1.FieldVal("Codigo"))
            If ncod = 1 Then   '  Evento 1 - Oculto com valor negativo que zera a base de 13° Adiantamento
                ' Pular base de 13° adiantamento
            Else
                If CDec(rst1.FieldVal("Valor")) = 0 Then GoTo pularIRRFCaixa2
                rst2.FindFirst(String.Format("Codigo = {0}", ncod))
                If Not rst2.NoMatch Then
                    If Val(rst2("CodIncidIrrf")) = tipoValor Then
                        ' -- Para DIRF Se Retenção Reter como Positivo / Se Base Reter como Negativo
                        If tipoValor <= 15 Then
                            If ncod >= 160 And ncod <= 269 Then
                                fator = -1
                            Else
                                fator = 1
                            End If
                        End If
                        valor = valor + CDec(rst1.FieldVal("Valor")) * fator
                    End If
                End If
            End If
pularIRRFCaixa2:
            rst1.MoveNext()
        Loop
        rst1.CloseRecordset()

        ' Rescisão e Ferias Mês anterior
        If mRescisao Or mFerias Then
            Dim tpFolha As Integer
            ' When both flags are set, vacation sheet type 7 is used because it is assigned last.
            If mRescisao Then tpFolha = 6
            If mFerias Then tpFolha = 7


            rst1 = MyApp.db.ExecuteDataSet(String.Concat(
                 "SELECT * FROM HistFolha",
                 String.Format(" WHERE FuncionarioID={0}", mFuncId),
                  String.Format(" And DataCalculo= {0}", DbHelper.DateToDBString(MyApp.CompetenciaAnterior.Data)),
                  String.Format(" And TipoFolha = {0}", tpFolha)), True, Nothing)


            Do While Not rst1.EOF
                ncod = CShort(rst1.FieldVal("Codigo"))
                If ncod = 1 Then   '  Evento 1 - Oculto com valor negativo que zera a base de 13° Adiantamento
                    ' Pular base de 13° adiantamento
                Else
                    If CDec(rst1.FieldVal("Valor")) = 0 Then GoTo pularIRRFCaixa3
                    rst2.FindFirst(String.Format("Codigo = {0}", ncod))
                    If Not rst2.NoMatch Then
                        If Val(rst2("CodIncidIrrf")) = tipoValor Then
                            ' -- Para DIRF Se Retenção Reter como Positivo / Se Base Reter como Negativo
                            If tipoValor <= 15 Then
                                If ncod >= 160 And ncod <= 269 Then
                                    fator = -1
                                Else
                                    fator = 1
                                End If
                            End If
                            valor = valor + CDec(rst1.FieldVal("Valor")) * fator
                        End If

                    End If
                End If
pularIRRFCaixa3:
                rst1.MoveNext()
            Loop
            rst1.CloseRecordset()
        End If
        ' The Eventos lookup is shared by all three passes and is closed only here.
        rst2.CloseRecordset()

        Return valor
    End Function

    ''' <summary>
    ''' IRRF total from the current FuncionarioFolha for companies without RegCaixa. The query
    ''' already filters on CodIncidIrrf, yet each row is still looked up in Eventos with FindFirst
    ''' and checked again. The same sign rule as in CompararEventoIRRFCaixa applies.
    ''' </summary>
    Private Function CompararEventoIRRFCompetencia(tipoValor As Integer) As Decimal
        Dim rst2 As AdoNetRecordset
        Dim ncod As Integer
        Dim valor As Decimal
        Dim fator As Integer = 1 ' Sempre Positivo


        rst2 = MyApp.db.ExecuteDataSet("SELECT * FROM Eventos ORDER BY Codigo", True, Nothing)

        Dim rst3 As AdoNetRecordset = MyApp.db.ExecuteDataSet(
            String.Concat("SELECT ff.Codigo, ff.Valor, e.CodIncidIrrf",
                                " FROM FuncionarioFolha AS ff",
                                " INNER JOIN Eventos AS e ON ff.Codigo = e.Codigo",
                                String.Format(" WHERE ff.FuncionarioID = {0}", mFuncId),
                                String.Format(" AND Val(e.CodIncidIrrf) = {0}", tipoValor)
            ), True, Nothing)


        Do While Not rst3.EOF
            ncod = rst3("Codigo")
            If ncod = 1 Then   '  Evento 1 - Oculto com valor negativo que zera a base de 13° Adiantamento
                ' Pular base de 13° adiantamento
            Else
                If CDec(rst3("Valor")) = 0 Then GoTo pularIRRFCompetencia
                rst2.FindFirst(String.Format("Codigo = {0}", ncod))
                If Not rst2.NoMatch Then
                    If Val(rst2("CodIncidIrrf")) = tipoValor Then
                        ' -- Para DIRF Se Retenção Reter como Positivo / Se Base Reter como Negativo
                        If tipoValor <= 15 Then
                            If ncod >= 160 And ncod <= 269 Then
                                fator = -1
                            Else
                                fator = 1
                            End If
                        End If
                        valor = valor + CDec(rst3("Valor")) * fator
                    End If
                End If
            End If
pularIRRFCompetencia:
            rst3.MoveNext()
        Loop
        rst3.CloseRecordset()
        rst2.CloseRecordset()

        Return valor
    End Function

    ''' <summary>
    ''' Sums the payroll events whose CodIncidFGTS equals tipoValor, subtracting events 160 to 269
    ''' and returning the absolute value. Monthly messages read FuncionarioFolha; annual messages
    ''' read history sheets 2 and 3 of the competence. The employee's Atividade and CodMotAfast are
    ''' loaded first for the event 293 rule.
    ''' </summary>
    Private Function CompararEventoFgts(tipoValor As Integer) As Decimal
        Dim ncod As Integer
        Dim valor As Decimal
        Dim fator As Integer

        Dim rst1 As AdoNetRecordset = MyApp.db.ExecuteDataSet(
                String.Concat(
                "SELECT Atividade, CodMotAfast",
                " FROM Funcionarios",
                String.Format(" WHERE FuncionarioID = {0}", mFuncId)), True, Nothing)

        ' In the monthly branch only positive values are read. Event 293 counts only when
        ' FolhaHelper.DeveEnviarBaseFgts accepts the employee and 293 is the only matching row, so
        ' 293 alongside event 10 on the same code is skipped.
        If mIndPeriodoApuracaoEvento = FolhaHelper.IndApuracao.Mensal Then
            Dim sql4 As String = String.Concat(
                "SELECT ff.Codigo, ff.Valor, e.CodIncidFGTS",
                " FROM FuncionarioFolha AS ff",
                " INNER JOIN Eventos AS e ON ff.Codigo = e.Codigo",
                String.Format(" WHERE ff.FuncionarioID = {0}", mFuncId),
                " AND ff.Valor > 0",
                String.Format(" AND Val(e.CodIncidFGTS) = {0}", tipoValor)
                )
            Dim rst4 As AdoNetRecordset = MyApp.db.ExecuteDataSet(sql4, True, Nothing)
            Do While Not rst4.EOF
                ncod = rst4("Codigo")
                If ncod = 293 Then  ' EV 293
                    If Not FolhaHelper.DeveEnviarBaseFgts(rst1("Atividade"), rst1("CodMotAfast")) Then GoTo pularFgts2
                    If rst4.RecordCount > 1 Then GoTo pularFgts2
                End If
                If ncod >= 160 And ncod <= 269 Then
                    fator = -1
                Else
                    fator = 1
                End If
                valor = valor + CDec(rst4("Valor")) * fator
pularFgts2:
                rst4.MoveNext()
            Loop
            rst4.CloseRecordset()
        End If

        ' In the annual branch, event 1, zero values and event 293 are always left out.
        If mIndPeriodoApuracaoEvento = FolhaHelper.IndApuracao.Anual Then
            Dim sql As String = String.Concat(
                    "SELECT hf.Codigo, hf.Valor, e.CodIncidFGTS",
                    " FROM HistFolha as hf",
                    " INNER JOIN Eventos as e ON hf.Codigo = e.Codigo",
                    String.Format(" WHERE hf.FuncionarioID={0}", mFuncId),
                    String.Format(" AND hf.DataCalculo= {0}", DbHelper.DateToDBString(MyApp.Competencia.Data)),
                    String.Format(" AND (hf.TipoFolha = {0}", 3),
                    String.Format(" OR hf.TipoFolha = {0})", 2),
                    String.Format(" AND Val(e.CodIncidFGTS) = {0}", tipoValor)
                    )
            Dim rst1b As AdoNetRecordset = MyApp.db.ExecuteDataSet(sql, True, Nothing)

            Do While Not rst1b.EOF
                ncod = CShort(rst1b("Codigo"))
                If ncod = 1 Then   '  Evento 1 - Oculto com valor negativo que zera a base de 13° Adiantamento
                    ' Pular base de 13° adiantamento
                Else
                    If CDec(rst1b("Valor")) = 0 Then GoTo pularFgts
                    If ncod = 293 Then  ' EV 293
                        GoTo pularFgts
                    End If
                    If ncod >= 160 And ncod <= 269 Then
                        fator = -1
                    Else
                        fator = 1
                    End If
                    valor = valor + CDec(rst1b("Valor")) * fator
                End If
pularFgts:
                rst1b.MoveNext()
            Loop
            rst1b.CloseRecordset()
        End If
        ' rst1 stays open across both branches because the monthly check for event 293 reads it.
        rst1.CloseRecordset()
        Return Math.Abs(valor)
    End Function

End Class
