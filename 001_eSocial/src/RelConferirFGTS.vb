' Builds an FGTS check report that compares, per employee, the values in the eSocial 5003 return
' rows for the current competency with the matching amounts found in payroll. btnOK_Click selects
' the employees of the chosen companies and sets the shared fields mFuncId and mTomadorEmpresa for
' each one. It then calls Verificar5003, which reads that employee's return rows, gets a payroll
' value from BuscarNaFolhaFGTS and a label from ObterDescricaoTipoValorFGTS for each row. Report
' rows collect in mFiltro, which is bound to the Crystal report only after the whole employee
' loop, so the shared fields must be set before each Verificar5003 call.
Imports Welralix.Sped
Class RelConferirFGTS

    ''' <summary>
    ''' Copy of the checkbox taken at click time; when True, an employee's rows reach the report
    ''' only if at least one of them differs.
    ''' </summary>
    Dim mSomenteDiferenca As Boolean
    ''' <summary>
    ''' Reset at the start of each Verificar5003 call and set when any of that employee's rows has
    ''' an eSocial value different from its payroll value.
    ''' </summary>
    Dim mTemDiferenca As Boolean
    ''' <summary>
    ''' Read from the first Empresas row of the selected companies only, and decides whether each
    ''' employee's CodDepto becomes the tomador shown in the report.
    ''' </summary>
    Dim mTemTomadorEmpresa As Boolean
    ''' <summary>
    ''' Current employee, set by the btnOK_Click loop and read by the queries in Verificar5003 and
    ''' BuscarNaFolhaFGTS.
    ''' </summary>
    Dim mFuncId As Integer

    ''' <summary>
    ''' Grows by one entry per reported return row across all employees and is handed whole to the
    ''' report.
    ''' </summary>
    Dim mFiltro As List(Of RelatorioTtx) = New List(Of RelatorioTtx)

    ''' <summary>
    ''' One report line; a list of these is given to the report as the data of the
    ''' eSocial_ConferirFGTS_ttx table.
    ''' </summary>
    Private Class RelatorioTtx
        Public FuncionarioId As Integer
        Public Tomador As String
        Public Descricao As String
        Public Vlr_eSocial As Decimal
        Public Vlr_Folha As Decimal
    End Class

    ''' <summary>
    ''' Parallel arrays filled per employee by Verificar5003, from index 1 up to that employee's row
    ''' count, to which they are sized anew for each employee.
    ''' </summary>
    Dim mTomadorEmpresa As String
    Dim mtipoValor(20) As Long
    Dim mTomador(20) As String
    Dim mDescricao(20) As String
    Dim mVlreSocial(20) As Decimal
    Dim mVlrFolha(20) As Decimal

    ''' <summary>
    ''' Opened in the Load handler and closed in FormClosed, so the close handler relies on Load
    ''' having run.
    ''' </summary>
    Dim mMonC As IRecordset

    Private Sub RelConferirFGTS_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        mMonC.CloseRecordset()
        Dispose()
    End Sub

    Private Sub RelConferirFGTS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mMonC = MyApp.db.ExecuteDataSet("SELECT * FROM MonitorCodigos", True)
        optAmbienteProducao.Checked = True ' marca chekBox ambiente de producao
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        If MyApp.EmpregadorSelecionado Is Nothing Then
            MsgBox("É necessário escolher um empregador.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        MyApp.SetWaitCursor()

        Dim cr = New CrystalHelper
        cr.OpenReport(MyApp.CombinarPastaModelos("eSocial_ConferirFGTS.rpt"))
        cr.ChangeTablesLocation(MyApp.db.DatabasePathAndName, False)

        Dim Ambiente As Integer = If(optAmbienteProducao.Checked, 1, 2)
        mSomenteDiferenca = chkSomenteDiferenca.Checked

        Dim tableName As String = "r"
        Dim criteria = New List(Of String)()
        criteria.Add(CStr(5001))

        Dim criteria_xml As String = String.Format(" AND {0}.TipoEvento IN ({1})", tableName, String.Join(",", criteria))


        Dim listaEmpresas = String.Join(",", MyApp.EmpregadorSelecionado.ListaEmpresasSelecionadas)
        Dim sWhere As String = String.Format(" WHERE Empresa IN ({0})", listaEmpresas)

        ' Keeps employees whose Atividade is 3 only when their DataRescisao falls in or after the
        ' competency month; any other Atividade value passes because the IIf yields True.
        Dim criteria_Func As String = String.Concat(
                String.Format(" AND IIf(Atividade={0},", 3),
                String.Format(" {0}, True)",
                              DbHelper.AnoMesToDbString("DataRescisao", MyApp.Competencia.AnoMes, ">=")))

        If optMatricula.Checked Then
            ' Val returns 0 for non-numeric text, so an empty box filters on Matricula = 0.
            criteria_Func += String.Format(" AND Matricula = {0}", CInt(Val(txtMatricula.Text)))
        End If


        Dim R As IRecordset = MyApp.db.ExecuteDataSet("SELECT * FROM Empresas" & sWhere, True)
        ' Only the current (first) row of the result is read, so one company's flag applies to
        ' every selected company.
        mTemTomadorEmpresa = R.FieldVal("GRPSpDEPTO")

        R = MyApp.db.ExecuteDataSet("SELECT * FROM Funcionarios" & sWhere & criteria_Func, True)

        While Not R.EOF
            mFuncId = R.FieldVal("FuncionarioID")
            ' When the flag is off, mTomadorEmpresa is not assigned here and keeps whatever value
            ' it already held.
            If mTemTomadorEmpresa Then
                mTomadorEmpresa = R.FieldVal("CodDepto")
            End If
            Verificar5003()
            R.MoveNext()
        End While
        ' Nothing is previewed when no employee produced a row, which with chkSomenteDiferenca on
        ' includes the case where every value matched.
        If mFiltro.Count > 0 Then
            cr.SetTableDataSource("eSocial_ConferirFGTS_ttx", mFiltro)
            cr.PreviewReport("Conferência do FGTS", MyApp.MainForm)
        Else
            MsgBox("Não há nada a ser impresso.")
        End If
        MyApp.ReleaseWaitCursor()
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

    Private Sub optMatricula_CheckedChanged(sender As Object, e As EventArgs) Handles optMatricula.CheckedChanged
        ' The registration box is only editable while the registration option is selected,
        ' matching when btnOK_Click adds the Matricula filter.
        txtMatricula.Enabled = optMatricula.Checked
    End Sub

    ''' <summary>
    ''' Reads the current employee's 5003 return rows for the competency date and fills the parallel
    ''' arrays row by row. It then copies them into mFiltro as a whole or not at all.
    ''' </summary>
    Private Sub Verificar5003()
        'buscando na table de retorno
        Dim R As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT * FROM EsocialMsgEventoRetorno" &
                    String.Format(" WHERE FuncionarioID = {0}", mFuncId) &
                    String.Format(" AND DtCompetencia = {0}", DbHelper.DateToDBString(MyApp.Competencia.Data)) &
                    " AND TipoEvento=5003", True)
        ReDim mtipoValor(R.RecordCount), mTomador(R.RecordCount), mDescricao(R.RecordCount), mVlreSocial(R.RecordCount), mVlrFolha(R.RecordCount)

        Dim cont As Integer
        Dim tpValor As Integer
        cont = 0
        mTemDiferenca = False

        While Not R.EOF
            cont += 1
            tpValor = CLng(R("TipoValor"))
            mtipoValor(cont) = tpValor
            mDescricao(cont) = ObterDescricaoTipoValorFGTS(tpValor)
            mTomador(cont) = mTomadorEmpresa ' salva o tomador empresa
            Dim VlrEsocial = CDec(R("Valor"))
            Dim VlrDesconto As Decimal
            VlrDesconto = CDec(R("ValorDesconto"))
            ' VlrDesconto goes in ByRef holding ValorDesconto from the return row and is replaced
            ' only when BuscarNaFolhaFGTS finds the matching payroll code. mTomador(cont) is also
            ' ByRef and may be overwritten with a payroll CodDepto.
            BuscarNaFolhaFGTS(tpValor, mTomador(cont), VlrEsocial, VlrDesconto)
            ' The raw Valor field is stored, not the VlrEsocial local, though both come from the
            ' same column.
            mVlreSocial(cont) = R("Valor")
            mVlrFolha(cont) = VlrDesconto
            ' A single differing row marks the whole employee, since the flag is never cleared
            ' inside the loop.
            If VlrEsocial <> VlrDesconto Then
                mTemDiferenca = True
            End If
            R.MoveNext()
        End While

        ' Rows are skipped only when "only differences" is on and nothing differed. Example:
        ' option on with three equal rows adds none; if one of the three differs, all three are
        ' added.
        If Not (mSomenteDiferenca And Not mTemDiferenca) Then
            Dim cont2 As Integer
            For cont2 = 1 To cont
                Dim RelTtx As New RelatorioTtx
                RelTtx.FuncionarioId = mFuncId
                RelTtx.Descricao = mDescricao(cont2)
                RelTtx.Tomador = mTomador(cont2)
                RelTtx.Vlr_eSocial = mVlreSocial(cont2)
                RelTtx.Vlr_Folha = mVlrFolha(cont2)
                mFiltro.Add(RelTtx)
            Next
        End If
        R.CloseRecordset()
    End Sub

    ''' <summary>
    ''' Looks up the payroll amount for one eSocial value type and writes it into VlrFolha, stopping
    ''' at the first payroll row whose event code matches the type. TomLancamentos rows for the
    ''' competency date are used when the tomador system is enabled and has any. Otherwise all
    ''' FuncionarioFolha rows of the employee are used, with no date filter.
    ''' </summary>
    Private Sub BuscarNaFolhaFGTS(ByVal tpValor As Integer, ByRef Tomador As String, ByVal VlreSocial As Decimal, ByRef VlrFolha As Decimal)
        Dim IsTomador As Boolean
        Dim Codigos As List(Of String) = New List(Of String)
        Dim CodigosINT As List(Of Integer) = New List(Of Integer)
        Dim R As IRecordset = Nothing
        If MainShared.gclsBancoDados(MainShared.ESistemasWelralix.qiTomador) Then
            R = MyApp.db.ExecuteDataSet("SELECT ff.*, e.NatRubrica, e.CodIncidFgts" &
                         " FROM TomLancamentos AS ff" &
                         " INNER JOIN Eventos AS e ON ff.Codigo = e.Codigo" &
                         String.Format(" WHERE ff.FuncionarioID = {0}", mFuncId) &
                         String.Format(" AND DataCalculo = {0}",
                                       DbHelper.DateToDBString(MyApp.Competencia.Data)), True)
            IsTomador = R.RecordCount > 0
        End If
        ' IsTomador stays False when the tomador system is off, so R is always assigned before
        ' the loop.
        If Not IsTomador Then
            R = MyApp.db.ExecuteDataSet("SELECT ff.*, e.NatRubrica, e.CodIncidFgts" &
                                        " FROM FuncionarioFolha AS ff" &
                                        " INNER JOIN Eventos AS e ON ff.Codigo = e.Codigo" &
                                        String.Format(" WHERE ff.FuncionarioID = {0}", mFuncId), True)
        End If

        While Not R.EOF
            Dim Codigo As Integer = R.FieldVal("Codigo")
            If IsTomador Then
                ' Tomador is overwritten for every row scanned, so it ends as the CodDepto of the
                ' matched row, or of the last row when nothing matched.
                Tomador = R.FieldVal("CodDepto")
            End If

            Dim flgDesconto As Boolean
            ' Types 51 to 72 and unlisted types both give False, so every type outside 11 to 32
            ' and 91 goes to the second branch.
            Select Case tpValor
                Case 11 To 32, 91
                    flgDesconto = True
                Case 51 To 72
                    flgDesconto = False
                Case Else
                    flgDesconto = False
            End Select

            ' Only types 11, 12, 21, 22 and 23 have a payroll code here. Type 13 or 91, for
            ' example, scans every row without a match, and VlrFolha keeps the ValorDesconto
            ' passed in.
            If flgDesconto = True Then
                Select Case tpValor
                    Case 11, 21
                        If Codigo = 328 Then
                            VlrFolha = R.FieldVal("Valor")
                            Exit Sub
                        End If
                    Case 12, 22
                        If Codigo = 330 Then
                            VlrFolha = R.FieldVal("Valor")
                            Exit Sub
                        End If
                    Case 23
                        If Codigo = 332 Then
                            VlrFolha = R.FieldVal("Valor")
                            Exit Sub
                        End If
                End Select
            ElseIf flgDesconto = False Then
                ' Only types 51, 52, 61, 62 and 63 map to a code; e.g. type 61 is satisfied by the
                ' first row with Codigo 329, while type 53 never matches.
                Select Case tpValor
                    Case 51, 61
                        If Codigo = 329 Then
                            VlrFolha = R.FieldVal("Valor")
                            Exit Sub
                        End If
                    Case 52, 62
                        If Codigo = 331 Then
                            VlrFolha = R.FieldVal("Valor")
                            Exit Sub
                        End If
                    Case 63
                        If Codigo = 333 Then
                            VlrFolha = R.FieldVal("Valor")
                            Exit Sub
                        End If

                End Select
            End If

            R.MoveNext()
        End While
    End Sub

    ''' <summary>
    ''' Returns the fixed label for an FGTS value type, or Nothing for any number without a case.
    ''' That includes numbers inside the ranges that have no label, such as 19, and numbers outside
    ''' them, such as 33.
    ''' </summary>
    Private Function ObterDescricaoTipoValorFGTS(ByVal tipoValor As Integer) As String
        Dim Retorno As String = Nothing

        ' The outer ranges group the types the same way BuscarNaFolhaFGTS does, so each label is
        ' found by first picking the range and then the exact number.
        Select Case tipoValor
            Case 11 To 32, 91
                Select Case tipoValor
                    Case 11
                        Retorno = "Base de Cálculo do FGTS"
                    Case 12
                        Retorno = "Base do FGTS 13° Salário"
                    Case 13
                        Retorno = "Base de Cálculo do FGTS Dissídio"
                    Case 14
                        Retorno = "Base de Cálculo do FGTS Dissídio 13º Salário"
                    Case 15
                        Retorno = "Base de Cálculo do FGTS - Aprendiz"
                    Case 16
                        Retorno = "Base de Cálculo do FGTS 13° Salário - Aprendiz"
                    Case 17
                        Retorno = "Base de Cálculo do FGTS Dissídio - Aprendiz"
                    Case 18
                        Retorno = "Base de Cálculo do FGTS Dissídio 13º Salário - Aprendiz"
                    Case 21
                        Retorno = "Base do FGTS Rescisório"
                    Case 22
                        Retorno = "Base do FGTS Rescisório - 13° Salário"
                    Case 23
                        Retorno = "Base do FGTS Rescisório - Aviso Prévio"
                    Case 24
                        Retorno = "Base de Cálculo do FGTS Rescisório - Dissídio"
                    Case 25
                        Retorno = "Base de Cálculo do FGTS Rescisório - Dissídio 13º Salário"
                    Case 26
                        Retorno = "Base de Cálculo do FGTS Rescisório - Dissídio Aviso Prévio"
                    Case 27
                        Retorno = "Base de Cálculo do FGTS Rescisório - Aprendiz"
                    Case 28
                        Retorno = "Base de Cálculo do FGTS Rescisório - 13° Salário Aprendiz"
                    Case 29
                        Retorno = "Base de Cálculo do FGTS Rescisório - Aviso Prévio Aprendiz"
                    Case 30
                        Retorno = "Base de Cálculo do FGTS Rescisório - Dissídio Aprendiz"
                    Case 31
                        Retorno = "Base de Cálculo do FGTS Rescisório - Dissídio 13° Salário Aprendiz"
                    Case 32
                        Retorno = "Base de Cálculo do FGTS Rescisório - Dissídio Aviso Prévio Aprendiz"
                    Case 91
                        Retorno = "Incidência suspensa em decorrência de decisão judicial"
                End Select
            Case 51 To 72
                Select Case tipoValor
                    Case 51
                        Retorno = "Depósito do FGTS"
                    Case 52
                        Retorno = "Depósito do FGTS 13° Salário"
                    Case 53
                        Retorno = "Depósito do FGTS Dissídio"
                    Case 54
                        Retorno = "Depósito do FGTS Dissídio 13º Salário"
                    Case 55
                        Retorno = "Depósito do FGTS - Aprendiz"
                    Case 56
                        Retorno = "Depósito do FGTS 13° Salário - Aprendiz"
                    Case 57
                        Retorno = "Depósito do FGTS Dissídio - Aprendiz"
                    Case 58
                        Retorno = "Depósito do FGTS Dissídio 13º Salário - Aprendiz"
                    Case 61
                        Retorno = "Depósito do FGTS Rescisório"
                    Case 62
                        Retorno = "Depósito do FGTS Rescisório - 13° Salário"
                    Case 63
                        Retorno = "Depósito do FGTS Rescisório - Aviso Prévio"
                    Case 64
                        Retorno = "Depósito do FGTS Rescisório - Dissídio"
                    Case 65
                        Retorno = "Depósito do FGTS Rescisório - Dissídio 13º Salário"
                    Case 66
                        Retorno = "Depósito do FGTS Rescisório - Dissídio Aviso Prévio"
                    Case 67
                        Retorno = "Depósito do FGTS Rescisório - Aprendiz"
                    Case 68
                        Retorno = "Depósito do FGTS Rescisório - 13° Salário Aprendiz"
                    Case 69
                        Retorno = "Depósito do FGTS Rescisório - Aviso Prévio Aprendiz"
                    Case 70
                        Retorno = "Depósito do FGTS Rescisório - Dissídio Aprendiz"
                    Case 71
                        Retorno = "Depósito do FGTS Rescisório - Dissídio 13° Salário Aprendiz"
                    Case 72
                        Retorno = "Depósito do FGTS Rescisório - Dissídio Aviso Prévio Aprendiz"
                End Select
            Case Else
        End Select
        Return Retorno
    End Function

    Private Sub btnOK_CursorChanged(sender As Object, e As EventArgs) Handles btnOK.CursorChanged

    End Sub
End Class
