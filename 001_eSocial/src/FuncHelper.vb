' Shared helpers for eSocial event generation that build and parse the text identifying a record,
' map payroll codes and units to eSocial values, and query the database through MyApp.db. The
' Extrair* routines read back the layouts the Desc* functions write: DescRegistro's "[empresa]
' matricula-" pattern and the Ini=/Fim=/Data= date tags. Across the class, 1/1/1900 is assigned as
' "no date", and dates are tested with DataHora.TemData. Many queries filter on MyApp.Competencia,
' MyApp.CompetenciaAnterior or MyApp.EmpregadorSelecionado, so these must be set before calling.
' Several routines return their results through ByRef parameters rather than a return value.
Imports Welralix.DAL
Imports Welralix.Sped.Esocial

Friend Class FuncHelper

    ''' <summary>
    ''' Builds "[empresa] matricula-nome" with the company padded to 3 digits and the matricula to
    ''' 6, optionally prefixed by the label and followed by descComplementar. For example, Empresa
    ''' 3, Matricula 1234, Nome "ABC" with the label gives "Funcionário: [003] 001234-ABC".
    ''' ExtrairMatricula depends on this layout.
    ''' </summary>
    Friend Shared Function DescRegistro(func As IRecordset, incluirRotuloFuncionario As Boolean,
                                        Optional descComplementar As String = Nothing) As String

        Dim rot As String = Nothing
        If incluirRotuloFuncionario Then rot = "Funcionário: "
        Return String.Format("{0}[{1:000}] {2:000000}-{3}{4}",
                             rot, func.FieldVal("Empresa"), func.FieldVal("Matricula"), func.FieldVal("Nome"), descComplementar)

    End Function

    ''' <summary>
    ''' Original yields Nothing, so concatenating the result adds no text; Retificacao yields the
    ''' bracketed suffix with its leading space.
    ''' </summary>
    Friend Shared Function DescRetif(indRetif As IndiceRetificacao) As String

        Dim desc As String
        Select Case indRetif
            Case IndiceRetificacao.Original : desc = Nothing
            Case IndiceRetificacao.Retificacao : desc = " [Retificação]"
        End Select
        Return desc

    End Function

    ''' <summary>
    ''' Writes the leave dates as Ini='dd/MM/yyyy' and Fim='dd/MM/yyyy' inside brackets, which is
    ''' the form ExtrairDatasAfast reads back. Only the dates that are set are written, and the
    ''' comma appears only when both are. With neither date the result is " []".
    ''' </summary>
    Friend Shared Function DescDatasAfast(item As ItemFiltro) As String

        Dim strDtIniFim As String = Nothing
        If DataHora.TemData(item.DataIniAfastamento) Then strDtIniFim = $"Ini='{item.DataIniAfastamento:dd/MM/yyyy}'"
        If DataHora.TemData(item.DataFimAfastamento) Then
            If Not String.IsNullOrEmpty(strDtIniFim) Then strDtIniFim += ", "
            strDtIniFim += $"Fim='{item.DataFimAfastamento:dd/MM/yyyy}'"
        End If
        Return $" [{strDtIniFim}]"

    End Function

    ''' <summary>
    ''' Writes the date in the Data='dd/MM/yyyy' form that ExtrairDataSst looks for.
    ''' </summary>
    Friend Shared Function DescDataSst(item As ItemFiltro) As String

        Return $" [Data='{item.DataSst:dd/MM/yyyy}']"

    End Function

    ''' <summary>
    ''' Reads back the Ini= and Fim= tags written by DescDatasAfast. Empty input sets both dates to
    ''' the 1/1/1900 "no date" value without parsing anything.
    ''' </summary>
    Friend Shared Sub ExtrairDatasAfast(descRegistroWelralix As String, ByRef dtIni As Date, ByRef dtFim As Date)

        If String.IsNullOrEmpty(descRegistroWelralix) Then
            dtIni = #1/1/1900#
            dtFim = #1/1/1900#
            Exit Sub
        End If

        Dim strDtIni As String = Edicao.ExtrairTexto(descRegistroWelralix, "Ini='", "'")
        dtIni = DataHora.ConvStrToDate(strDtIni, "dd/MM/yyyy")
        Dim strDtFim As String = Edicao.ExtrairTexto(descRegistroWelralix, "Fim='", "'")
        dtFim = DataHora.ConvStrToDate(strDtFim, "dd/MM/yyyy")

    End Sub

    ''' <summary>
    ''' Counterpart of DescDataSst. Empty input yields the 1/1/1900 "no date" value.
    ''' </summary>
    Friend Shared Sub ExtrairDataSst(descRegistroWelralix As String, ByRef dt As Date)

        If String.IsNullOrEmpty(descRegistroWelralix) Then
            dt = #1/1/1900#
            Exit Sub
        End If

        Dim strDt As String = Edicao.ExtrairTexto(descRegistroWelralix, "Data='", "'")
        dt = DataHora.ConvStrToDate(strDt, "dd/MM/yyyy")

    End Sub

    ''' <summary>
    ''' Takes the text between "]" and "-" in DescRegistro's layout, so " 001234" becomes 1234,
    ''' because Val skips the leading space and the zeros. Empty input yields 0.
    ''' </summary>
    Friend Shared Sub ExtrairMatricula(descRegistroWelralix As String, ByRef matricula As Integer)

        If String.IsNullOrEmpty(descRegistroWelralix) Then matricula = 0 : Exit Sub

        Dim strMat As String = Edicao.ExtrairTexto(descRegistroWelralix, "]", "-")
        matricula = CInt(Val(strMat))

    End Sub

    ''' <summary>
    ''' Category 0 counts as bound. For example, 101 gives group 1 and 301 gives group 3, both true,
    ''' while 201 gives group 2 and is false.
    ''' </summary>
    Friend Shared Function TrabalhadorComVinculo(categTrabalhadorEsocial As Short) As Boolean

        If categTrabalhadorEsocial = 000 Then Return True

        Dim grupoCateg As Short = 0
        ' 305 and 308 keep group 0 and therefore return False, even though the hundreds digit
        ' alone would place them in group 3.
        If categTrabalhadorEsocial <> 305 _
        And categTrabalhadorEsocial <> 308 Then grupoCateg = CShort(categTrabalhadorEsocial \ 100)

        Return grupoCateg = 1 Or grupoCateg = 3

    End Function

    ''' <summary>
    ''' Both outputs are reset first, so a failed lookup leaves the CNPJ empty and the base month 0.
    ''' </summary>
    Friend Shared Sub ObterInfoSind(codSindicato As Short, codEmpresa As Short,
                                    ByRef cnpjSind As String, ByRef dataBaseSind As SByte)

        cnpjSind = ""
        dataBaseSind = Nothing

        Dim rs As IRecordset
        ' The union's own code is tried only when it is positive. Otherwise rs stays Nothing and
        ' the company's union below is used.
        If codSindicato > 0 Then rs = MyApp.db.ExecuteDataSet($"SELECT Cnpj, DataBase FROM Sindicatos WHERE Codigo = {codSindicato}", True, Nothing)
        ' Fallback used when the first lookup was skipped or returned no row: the union linked to
        ' the company through Empresas.CodSindicato.
        If rs Is Nothing OrElse rs.EOF Then rs = MyApp.db.ExecuteDataSet(
            "SELECT s.Cnpj, s.DataBase FROM Sindicatos AS s INNER JOIN Empresas AS e ON s.Codigo = e.CodSindicato" &
            $" WHERE e.Empresa = {codEmpresa}", True, Nothing)
        If rs Is Nothing OrElse rs.EOF Then Exit Sub
        cnpjSind = rs.FieldVal("Cnpj")
        ' A missing CNPJ becomes 14 zeros. A present one is reduced to its digits, so punctuation
        ' is removed.
        If String.IsNullOrEmpty(cnpjSind) Then
            cnpjSind = New String("0"c, 14)
        Else
            cnpjSind = Helpers.FiltrarNumeros(cnpjSind)
        End If
        dataBaseSind = rs.FieldVal("DataBase")

    End Sub

    ''' <summary>
    ''' A blank or whitespace-only number is replaced by "S/N". Any other value is returned as
    ''' given, untrimmed.
    ''' </summary>
    Friend Shared Function NumeroLogradouro(posDeterminante As String) As String

        If posDeterminante.Trim.Length = 0 Then Return "S/N"
        Return posDeterminante

    End Function

    ''' <summary>
    ''' Salary types 2 and 3 map to unit 1, and every other type maps to 5.
    ''' </summary>
    Friend Shared Function UnidadeSalarioFixo(tpSalario As Short) As SByte

        If tpSalario = 2 Or tpSalario = 3 Then Return 1
        Return 5

    End Function

    ''' <summary>
    ''' A value is returned only for identification type 1 with non-empty text, reduced to digits.
    ''' Every other case gives Nothing.
    ''' </summary>
    Friend Shared Function CpfDependente(tipoIdent As Byte, identificacao As String) As String

        If tipoIdent = 1 And Not String.IsNullOrEmpty(identificacao) Then Return Helpers.FiltrarNumeros(identificacao)
        Return Nothing

    End Function

    Friend Shared Function ConvTipoDependente(tipo As Byte) As String

        ' Converte para carregar com zero a esquerda
        Return $"{tipo:00}"

    End Function

    ''' <summary>
    ''' Zero units return Nothing, which a Decimal result reads as 0. Because And binds tighter than
    ''' Or, the minutes branch covers event types 2 and 6 for any salary, and type 5 only when the
    ''' salary type is 2 or 3.
    ''' </summary>
    Friend Shared Function ConvUnidadesParaDecimal(tpEvento As Integer, tpSalario As Integer, unidades As Single) As Decimal

        If unidades = 0 Then Return Nothing

        ' Hora
        Dim dRet As Decimal
        If tpEvento = 2 _
        Or tpEvento = 6 _
        Or tpEvento = 5 And (tpSalario = 2 Or tpSalario = 3) Then
            ' Está em minutos
            dRet = Helpers.ConvMinutosParaDecimal(CInt(unidades))
        Else
            ' Dia ou mês
            dRet = unidades
        End If
        ' The value from either branch is passed to Helpers.ConvDec with 2 decimal places.
        Return Helpers.ConvDec(dRet, 2)

    End Function

    ''' <summary>
    ''' Uses the same minutes-or-days test as ConvUnidadesParaDecimal and rounds partial days up.
    ''' For example, minutosNoMes 13200 gives 440 minutes per day, so 900 minutes is about 2.05 days
    ''' and returns 3. Zero units return 0.
    ''' </summary>
    Friend Shared Function ConvUnidadesParaDias(tpSalario As Integer, minutosNoMes As Integer,
                                                tpEvento As Integer, unidades As Single) As SByte

        If unidades = 0 Then Return Nothing

        Dim divisor As Integer
        Dim unidadesPorDia As Decimal
        If tpEvento = 2 _
        Or tpEvento = 6 _
        Or tpEvento = 5 And (tpSalario = 2 Or tpSalario = 3) Then
            ' Está em minutos
            divisor = minutosNoMes \ 30
            unidadesPorDia = CDec(unidades) / divisor
        Else
            ' Dia ou mês
            unidadesPorDia = unidades
        End If
        Return CSByte(Math.Ceiling(unidadesPorDia))

    End Function

    ''' <summary>
    ''' Every ByRef output is reset before any branch, so callers see cleared values whenever the
    ''' result is 1 without transfer data.
    ''' </summary>
    Friend Shared Function ConvTipoAdmissao(tipoAdmissaoWelralix As Object, funcionarioId As Integer,
                                            Optional ByRef tpInscAnt As SByte = 0, Optional ByRef cnpjEmpregAnt As String = Nothing, Optional ByRef matricAnt As String = Nothing,
                                            Optional ByRef dtTransf As Date = Nothing) As SByte

        tpInscAnt = Nothing
        cnpjEmpregAnt = Nothing
        matricAnt = Nothing
        dtTransf = #1/1/1900#
        Dim tipoAdmWelralix As Double = Val(CStr(tipoAdmissaoWelralix))

        ' Admission types 0, 1, 2 and 5 always map to 1. Types 3 and 4 need the transfer history
        ' below. Any other value returns 0.
        If tipoAdmWelralix = 0 _
        Or tipoAdmWelralix = 1 _
        Or tipoAdmWelralix = 2 _
        Or tipoAdmWelralix = 5 Then Return 1

        If tipoAdmWelralix = 3 Or tipoAdmWelralix = 4 Then

            ' Verificamos se trata de uma transferência para empresas do mesmo CNPJ
            Dim rs As AdoNetRecordset = MyApp.db.ExecuteDataSet(
                                            "SELECT TOP 1 * FROM HistTransferencias" &
                                            $" WHERE FuncionarioID = {funcionarioId}" &
                                            " AND TipoTransf = 'E' ORDER BY DtTransf DESC", True, Nothing)
            ' With no external transfer ('E') on record, the admission is treated as type 1.
            If rs.RecordCount = 0 Then Return 1

            tpInscAnt = rs("TipoInscricaoExterno")
            cnpjEmpregAnt = rs("NrInscricaoExterno")

            ' Recuperamos informação da empresa de origem
            If String.IsNullOrEmpty(cnpjEmpregAnt) AndAlso CShort(rs("EmpresaOrigem")) > 0 Then
                Dim rsEmp As AdoNetRecordset = MyApp.db.ExecuteDataSet(
                                                    "SELECT TipoIdent, Identificacao FROM Empresas" &
                                                    $" WHERE Empresa = {rs("EmpresaOrigem")}", True, Nothing)
                If rsEmp.RecordCount > 0 Then
                    tpInscAnt = rsEmp("TipoIdent")
                    cnpjEmpregAnt = rsEmp("Identificacao")
                End If
                rsEmp.CloseRecordset()
            End If

            If String.IsNullOrEmpty(cnpjEmpregAnt) Then Return 1

            Dim cnpjEmpregAtu As String
            matricAnt = rs("MatriculaOrigem")
            dtTransf = rs("DtTransf")
            ' For inscription type 1 only the first 8 characters are compared with the selected
            ' employer's inscription. A matching root means the transfer stayed within the same
            ' employer, so the predecessor data is cleared and the result is 1.
            If tpInscAnt = 1 Then
                cnpjEmpregAtu = Left(cnpjEmpregAnt, 8)
            Else
                cnpjEmpregAtu = cnpjEmpregAnt
            End If
            If cnpjEmpregAtu = MyApp.EmpregadorSelecionado.Empregador.NrInscricaoArquivo Then
                cnpjEmpregAnt = Nothing
                matricAnt = Nothing
                dtTransf = #1/1/1900#
            End If
            If String.IsNullOrEmpty(cnpjEmpregAnt) Then Return 1
            ' Type 2 is returned only when a predecessor from a different employer remains, with
            ' matricAnt and dtTransf filled from the transfer row.
            Return 2

        End If

        Return 0

    End Function

    ''' <summary>
    ''' Only the four listed RAIS link codes give 2. Every other value, including Nothing, gives 1.
    ''' </summary>
    Friend Shared Function ConvNaturezaAtividade(vinculoRais As String) As SByte

        Select Case vinculoRais
            Case "20", "25", "70", "75" : Return 2
            Case Else
                Return 1
        End Select

    End Function

    ''' <summary>
    ''' Empty input gives 1. Codes 01–04 and 05–08 map in pairs to grades 1–4, and 05–08 are the
    ''' same codes TemMultiplosVinculos treats as multiple links. Any other text returns 0.
    ''' </summary>
    Friend Shared Function ConvGrauExposicaoAgenteNocivo(ocorrencia As String) As SByte

        If String.IsNullOrEmpty(ocorrencia) Then Return 1
        Select Case ocorrencia
            Case "01", "05" : Return 1
            Case "02", "06" : Return 2
            Case "03", "07" : Return 3
            Case "04", "08" : Return 4
        End Select

        Return 0

    End Function

    ''' <summary>
    ''' Compares the exact string, so "105" with padding or leading zeros does not match.
    ''' </summary>
    Friend Shared Function PaisBrasil(codPais As String) As Boolean

        Return codPais = "105"

    End Function

    ''' <summary>
    ''' Unlike DuracaoContratoTrab, category "01" here needs only some end date, not one after a
    ''' reference date.
    ''' </summary>
    Friend Shared Function TipoContratoTrab(categoriaTrabalhador As String,
                                            dtTerminoContrato As Date) As SByte

        If categoriaTrabalhador = "04" _
        Or categoriaTrabalhador = "07" Then

            ' Se Classe Trabalhador for 04 ou 07, o tipo de contrato
            ' deve ser "2"

            Return 2

        ElseIf categoriaTrabalhador = "01" _
        And DataHora.TemData(dtTerminoContrato) Then

            ' Se Classe Trabalhador for 01 e houver data prevista para
            ' finalização do contrato, o tipo de contrato deve ser "2"

            Return 2

        Else

            Return 1

        End If

    End Function

    ''' <summary>
    ''' The admission day counts as day one. For example, ContrExp 45 ends on admission + 44 days,
    ''' and ProrExp 45 ends on admission + 89 days. Either period of 0 yields the 1/1/1900 "no date"
    ''' value.
    ''' </summary>
    Friend Shared Sub TerminoContratoTrab(func As IRecordset,
                                          ByRef dtFimExperiencia As Date, ByRef dtFimProrrogacao As Date)

        Dim dtAdm As Date = func.FieldVal("Admissao")
        Dim pExp As Short = func.FieldVal("ContrExp")
        Dim pPro As Short = func.FieldVal("ProrExp")

        If pExp = 0 Then
            dtFimExperiencia = #1/1/1900#
        Else
            dtFimExperiencia = dtAdm.AddDays(pExp - 1)
        End If
        If pPro = 0 Then
            dtFimProrrogacao = #1/1/1900#
        Else
            dtFimProrrogacao = dtAdm.AddDays(pExp + pPro - 1)
        End If

    End Sub

    ''' <summary>
    ''' The base type comes from the Welralix category: "04" or "07" gives 2, and anything else
    ''' gives 1. It is then adjusted using the contract end date relative to dtReferencia, which
    ''' defaults to today.
    ''' </summary>
    Friend Shared Sub DuracaoContratoTrab(func As IRecordset, ByRef tipoContrato As SByte,
                                          ByRef dtTerminoContrato As Date,
                                          Optional dtReferencia As Date? = Nothing)

        Dim categTrabWelralix As String = func.FieldVal("CategoriaTrabalhador")
        Dim categTrabEsocial As Short = func.FieldVal("CategTrabalhadorEsocial")

        If categTrabWelralix = "04" _
        Or categTrabWelralix = "07" Then
            tipoContrato = 2
        Else
            tipoContrato = 1
        End If

        If Not dtReferencia.HasValue Then dtReferencia = Date.Today
        Dim dtFimEx As Date
        Dim dtFimPror As Date
        TerminoContratoTrab(func, dtFimEx, dtFimPror)

        ' Verifica se existe alguma data de término futura

        dtTerminoContrato = #1/1/1900#

        ' The experience end date is kept while it is after the reference date. Once it has
        ' passed, the extension end date replaces it when one exists.
        If DataHora.TemData(dtFimEx) Then
            dtTerminoContrato = dtFimEx
            If dtFimEx > dtReferencia Then
            ElseIf DataHora.TemData(dtFimPror) Then
                dtTerminoContrato = dtFimPror
            End If
        End If

        ' Category "01" switches to type 2 only when the chosen end date lies after the reference
        ' date. eSocial category 111 set to type 2 without any end date falls back to type 1.
        If categTrabWelralix = "01" _
        AndAlso DataHora.TemData(dtTerminoContrato) _
        AndAlso dtTerminoContrato > dtReferencia Then
            tipoContrato = 2
        ElseIf categTrabEsocial = 111 _
        AndAlso tipoContrato = 2 _
        AndAlso Not DataHora.TemData(dtTerminoContrato) Then
            tipoContrato = 1
        End If

    End Sub

    ''' <summary>
    ''' A numeric category is padded to three digits, so 1 becomes "001" and 101 stays "101".
    ''' </summary>
    Friend Shared Function CodCategArquivo(categoriaTrabalhador As Object) As String

        Return $"{categoriaTrabalhador:000}"

    End Function

    ''' <summary>
    ''' Returns the first digit of the category as a number, so 101 gives 1, 701 gives 7 and 5 gives
    ''' 5. A negative value starts with "-", fails TryParse and returns 0.
    ''' </summary>
    Friend Shared Function GrupoCateg(categoriaTrabalhador As Object) As Short

        Dim strCateg As String = CShort(categoriaTrabalhador).ToString
        strCateg = Left(strCateg, 1)

        Dim grupo As Short
        If Short.TryParse(strCateg, grupo) Then Return grupo

        Return 0

    End Function

    ''' <summary>
    ''' Val reads "05" as 5, so codes 05 through 08 return True. Empty or non-numeric text reads as
    ''' 0 and returns False.
    ''' </summary>
    Friend Shared Function TemMultiplosVinculos(ocorrencia As String) As Boolean

        Dim codOcorrencia As Double = Val(ocorrencia)
        If codOcorrencia >= 5 AndAlso codOcorrencia <= 8 Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Returns True when the leave start or end, or the last vacation period's start or end, falls
    ''' in the current or the previous competence month. The checks run in that order, and the
    ''' vacation query runs only when both leave dates miss.
    ''' </summary>
    Friend Shared Function TemAfastamento(func As IRecordset) As Boolean

        If (DataHora.AnoMes(func.FieldVal("AfastamentoInicio")) = MyApp.Competencia.AnoMes _
        Or DataHora.AnoMes(func.FieldVal("AfastamentoInicio")) = MyApp.CompetenciaAnterior.AnoMes) Then _
            Return True

        If (DataHora.AnoMes(func.FieldVal("AfastamentoFim")) = MyApp.Competencia.AnoMes _
        Or DataHora.AnoMes(func.FieldVal("AfastamentoFim")) = MyApp.CompetenciaAnterior.AnoMes) Then _
            Return True

        Dim rsFer As AdoNetRecordset =
            MyApp.db.ExecuteDataSet("SELECT * FROM FuncionarioFerias" &
                $" WHERE FuncionarioID = {func.FieldVal("FuncionarioID")}", True, Nothing)
        If (DataHora.AnoMes(rsFer.Item("UltPerFerIni")) = MyApp.Competencia.AnoMes _
        Or DataHora.AnoMes(rsFer.Item("UltPerFerIni")) = MyApp.CompetenciaAnterior.AnoMes) Then _
            Return True

        If (DataHora.AnoMes(rsFer.Item("UltPerFerFim")) = MyApp.Competencia.AnoMes _
        Or DataHora.AnoMes(rsFer.Item("UltPerFerFim")) = MyApp.CompetenciaAnterior.AnoMes) Then _
            Return True

        Return False

    End Function

    ''' <summary>
    ''' Runs three checks in order and returns at the first hit. Each check counts only when the
    ''' history row's DataAlteracao is after dtProcessamentoEnvioAceito. motivo is cleared only when
    ''' every check fails.
    ''' </summary>
    Friend Shared Function TemSalarioAlterado(funcionarioID As Integer,
                                              dtProcessamentoEnvioAceito As Date,
                                              Optional ByRef motivo As String = Nothing) As Boolean

        ' Verifica se o salário base foi alterado com uma data anterior
        ' à data de processamento

        Dim vlrAtu As Decimal = MyApp.db.ExecuteScalar("SELECT Valor FROM FuncionarioLancamentos" &
            $" WHERE FuncionarioID = {funcionarioID}" &
            " AND Codigo = 1")
        ' Latest salary history before the competence start, with the highest HistCargosSalariosID
        ' breaking ties on the same date. A salary different from the current base value
        ' (FuncionarioLancamentos code 1) counts as a change.
        Dim rsHist As IRecordset =
            MyApp.db.ExecuteDataSet("SELECT TOP 1 * FROM HistCargosSalarios" &
                $" WHERE FuncionarioID = {funcionarioID}" &
                $" AND DataAlteracao < {DbHelper.DateToDBString(MyApp.Competencia.Data)}" &
                " ORDER BY DataAlteracao DESC, HistCargosSalariosID DESC", True, Nothing)

        Dim vlrAtuAnterior As Decimal
        If rsHist.RecordCount > 0 Then
            vlrAtuAnterior = rsHist.FieldVal("Salario")
            If vlrAtuAnterior <> vlrAtu Then
                If CDate(rsHist.FieldVal("DataAlteracao")) > dtProcessamentoEnvioAceito Then
                    motivo = rsHist.FieldVal("Motivo")
                    Return True
                End If
            End If
        End If

        ' Verifica se houve alteração no decorrer do mês analisado
        rsHist = MyApp.db.ExecuteDataSet("SELECT TOP 1 * FROM HistCargosSalarios" &
                $" WHERE FuncionarioID = {funcionarioID}" &
                $" AND DataAlteracao >= {DbHelper.DateToDBString(MyApp.Competencia.Data)}" &
                " ORDER BY DataAlteracao DESC, HistCargosSalariosID DESC", True, Nothing)

        ' Latest change from the competence start onward, compared with the previous salary found
        ' above. That previous salary is 0 when no earlier history exists, so any positive salary
        ' differs.
        If rsHist.RecordCount > 0 Then
            If CDec(rsHist.FieldVal("Salario")) <> vlrAtuAnterior Then
                If CDate(rsHist.FieldVal("DataAlteracao")) > dtProcessamentoEnvioAceito Then
                    motivo = rsHist.FieldVal("Motivo")
                    Return True
                End If
            End If
        End If

        ' Verifica se houve alteração com código 2206-Alteração de salário em razão da pandemia do COVID-19
        If MyApp.Competencia.AnoMes >= 202003 Then
            rsHist = MyApp.db.ExecuteDataSet("SELECT TOP 1 * FROM HistCargosSalarios" &
                $" WHERE FuncionarioID = {funcionarioID}" &
                $" AND DataAlteracao >= {DbHelper.DateToDBString(MyApp.Competencia.Data)}" &
                " AND Left(Motivo, 5) = 'COVID'" &
                " ORDER BY DataAlteracao DESC, HistCargosSalariosID DESC", True, Nothing)

            ' Rows whose Motivo already contains "2206 enviando" or "2206 enviado" are skipped, so
            ' the same COVID change is not reported again.
            If rsHist.RecordCount > 0 Then
                If CStr(rsHist.FieldVal("Motivo")).IndexOf("2206 enviando") < 0 _
                AndAlso CStr(rsHist.FieldVal("Motivo")).IndexOf("2206 enviado") < 0 Then
                    If CDate(rsHist.FieldVal("DataAlteracao")) > dtProcessamentoEnvioAceito Then
                        motivo = rsHist.FieldVal("Motivo")
                        Return True
                    End If
                End If
            End If
        End If

        motivo = Nothing
        Return False

    End Function

    ''' <summary>
    ''' Looks only at the latest COVID-prefixed history row since the previous competence start. It
    ''' requires a base-salary entry (code 1) to exist and Motivo to be free of the 2206 sending
    ''' markers.
    ''' </summary>
    Friend Shared Function CovidAlteracaoSalario(funcionarioID As Integer,
                                                 ByRef dtAlteracao As Date, Optional ByRef salario As Decimal = 0,
                                                 Optional ByRef observacao As String = Nothing,
                                                 Optional ByRef idHistCargosSalarios As Integer = 0) As Boolean

        ' Código 2206-alteração de salário em razão da pandemia do COVID-19
        ' Será verificado apenas o último caso registrado
        Dim rsVlr As AdoNetRecordset =
            MyApp.db.ExecuteDataSet("SELECT * FROM FuncionarioLancamentos" &
                $" WHERE FuncionarioID = {funcionarioID}" &
                " AND Codigo = 1", True, Nothing)
        Dim rsHist As AdoNetRecordset =
            MyApp.db.ExecuteDataSet("SELECT TOP 1 * FROM HistCargosSalarios" &
                $" WHERE FuncionarioID = {funcionarioID}" &
                $" AND DataAlteracao >= {DbHelper.DateToDBString(MyApp.CompetenciaAnterior.Data)}" &
                " AND Left(Motivo, 5) = 'COVID' ORDER BY DataAlteracao DESC", True, Nothing)

        ' And and AndAlso share precedence and group left to right, so Motivo is read only after
        ' both row counts are confirmed.
        If rsVlr.RecordCount > 0 _
        And rsHist.RecordCount > 0 _
        AndAlso CStr(rsHist.Item("Motivo")).IndexOf("2206 enviando") < 0 _
        AndAlso CStr(rsHist.Item("Motivo")).IndexOf("2206 enviado") < 0 _
        Then

            idHistCargosSalarios = rsHist.Item("HistCargosSalariosID")
            dtAlteracao = rsHist.Item("DataAlteracao")
            ' A zero or negative history salary leaves the caller's salario unchanged.
            If CDec(rsHist.Item("Salario")) > 0 Then salario = rsHist.Item("Salario")

            ' Prepara observação
            Dim partes() As String = CStr(rsHist.Item("Motivo")).Split(" "c)
            ' With four or more space-separated words, the second is reported as the period in
            ' days and the fourth as the percentage. For example, "COVID 60 X 50" yields "Prazo:
            ' 60 dias, Percentual: 50". This test runs before the RETORNO check, so any Motivo of
            ' four or more words takes this branch. When neither case matches, observacao keeps
            ' its incoming value.
            If partes.Count >= 4 Then
                Dim strPrazo As String = partes(1)
                Dim strPercent As String = partes(3)
                observacao = $"COVID-19 Redução salarial -> Prazo: {strPrazo} dias, Percentual: {strPercent}"
            ElseIf CStr(rsHist.Item("Motivo")).StartsWith("COVID RETORNO") Then
                observacao = "COVID-19 Término da redução salarial"
            End If

            Return True

        End If

        ' On failure only the date and observacao are reset. salario and idHistCargosSalarios keep
        ' the caller's values.
        dtAlteracao = Date.MinValue
        observacao = Nothing

        Return False

    End Function

    ''' <summary>
    ''' The PIS from the documents record takes precedence, and InscrINSS from the employee record
    ''' is the fallback.
    ''' </summary>
    Friend Shared Function NisTrabalhador(func As IRecordset, funcDocs As IRecordset) As String

        If Not String.IsNullOrEmpty(funcDocs.FieldVal("PIS")) Then _
            Return Helpers.ConvStr(funcDocs.FieldVal("PIS"))
        Return Helpers.ConvStr(func.FieldVal("InscrINSS"))

    End Function

    ''' <summary>
    ''' The eSocial matricula takes precedence. Otherwise the internal matricula is returned through
    ''' CInt, so a value such as "001234" becomes "1234".
    ''' </summary>
    Friend Shared Function MatriculaTrabalhador(func As IRecordset) As String

        If Not String.IsNullOrEmpty(func.FieldVal("MatriculaEsocial")) Then _
            Return Helpers.ConvStr(func.FieldVal("MatriculaEsocial"))
        Return Helpers.ConvStr(CStr(CInt(func.FieldVal("Matricula"))))

    End Function

    ''' <summary>
    ''' The output list always starts with the worker's own link, so without the
    ''' MultiploVinculoInterno flag it holds exactly that one entry.
    ''' </summary>
    Friend Shared Sub VerificarMultiplosVinculosNoMesmoEmpregador(func As IRecordset, funcDocs As IRecordset,
                                                                  filtroEventos As List(Of ItemFiltro),
                                                                  ByRef vinculosTrabalhador As List(Of VinculoTrabalhador))

        ' Verifica existência de múltiplos vinculos no mesmo empregador

        vinculosTrabalhador = New List(Of VinculoTrabalhador) From {
            NovoVinculoTrabalhador(func)
        }

        If Not CBool(func.FieldVal("MultiploVinculoInterno")) Then Exit Sub

        ' Finds the other employee records with the same CPF in companies whose first 8
        ' identification characters equal the selected employer's inscription. Records with
        ' Atividade 3 are kept only if their rescission falls in or after the competence month.
        Dim rsFunc As AdoNetRecordset =
            MyApp.db.ExecuteDataSet(
                "SELECT f.FuncionarioID, f.Empresa, f.Matricula, f.CategTrabalhadorEsocial, f.Admissao, f.DataRescisao" &
                " FROM FuncionarioDocumentos AS fd INNER JOIN (Funcionarios AS f" &
                " INNER JOIN Empresas AS e ON e.Empresa = f.Empresa)" &
                " ON f.FuncionarioID = fd.FuncionarioID" &
                $" WHERE f.FuncionarioID <> {func.FieldVal("FuncionarioID")}" &
                $" AND fd.CPF = {DbHelper.FormatDBString(funcDocs.FieldVal("CPF"))}" &
                " AND IIf(f.Atividade=3," &
                $" {DbHelper.AnoMesToDbString("f.DataRescisao", MyApp.Competencia.AnoMes, ">=")}, True)" &
                $" AND Left(e.Identificacao, 8) = {DbHelper.FormatDBString(MyApp.EmpregadorSelecionado.Empregador.NrInscricaoArquivo)}" &
                " ORDER BY f.Empresa, f.Matricula", True, Nothing)
        While Not rsFunc.EOF
            ' Desconsideração do vínculo no filtro de eventos
            Dim idx As Integer = filtroEventos.FindIndex(Function(item As ItemFiltro) item.IdRegistroWelralix = CInt(rsFunc("FuncionarioID")))
            If idx >= 0 Then filtroEventos(idx).IdRegistroWelralix = Nothing
            vinculosTrabalhador.Add(NovoVinculoTrabalhador(rsFunc))
            rsFunc.MoveNext()
        End While

    End Sub

    ''' <summary>
    ''' Only the last 31 characters are read, and position i marks day i + 1 when it holds "S". For
    ''' example, "NNSNS" gives {3, 5}. A missing or empty value returns {0}, while a value with no
    ''' "S" returns an empty array.
    ''' </summary>
    Friend Shared Function DiasTrabIntermitente(funcionarioId As Integer) As SByte()

        Dim t7DiasTrabIntermitente As Object = MyApp.db.ExecuteScalar(
            $"SELECT DiasTrabContratoInterm FROM FichaT7 WHERE FuncionarioID={funcionarioId}")
        If t7DiasTrabIntermitente Is Nothing OrElse Len(t7DiasTrabIntermitente) = 0 Then Return New SByte() {0}
        Dim t7DiasDoMes As String = Right(t7DiasTrabIntermitente, 31)
        Dim dias As New List(Of SByte)
        For i = 0 To t7DiasDoMes.Length - 1
            If t7DiasDoMes(i) = "S"c Then dias.Add(i + 1)
        Next
        Return dias.ToArray

    End Function

    Friend Shared Function JornadaPossuiHorarioNoturno(funcionarioId As Integer,
                                                       codHorario As Integer) As Boolean

        ' Obtem configuração de perfil de ponto, para em seguida obter o
        ' horário noturno

        Dim dtIniNot As Date
        Dim dtFimNot As Date

        ' The night window is read from the employee's Ponto profile only when that database is
        ' enabled. Otherwise the dates stay unset and the default below applies.
        If MainShared.gclsBancoDados(MainShared.ESistemasWelralix.qiPonto) Then
            Dim perfilId As Integer =
                    MyApp.db.ExecuteScalar(
                        $"SELECT PerfilConfigID FROM PontoFuncionarios WHERE FuncionarioID = {funcionarioId}")
            Using rsPerf As AdoNetRecordset =
                    MyApp.db.ExecuteReader(
                        $"SELECT * FROM PontoPerfisConfiguracao WHERE PerfilConfigID = {perfilId}")
                If Not rsPerf.EOF Then
                    dtIniNot = rsPerf("InicioAdicionalNoturno")
                    dtFimNot = rsPerf("FimAdicionalNoturno")
                End If
            End Using
        End If

        ' Default night window from 22:00 on the 1/1/1900 base day to 05:00 on the following day.
        If Not DataHora.TemData(dtIniNot) Then
            ' Por padrão, horário noturno começa às 22:00
            ' e termina às 05:00 do dia seguinte
            dtIniNot = #1/1/1900 10:00:00 PM#
            dtFimNot = #1/2/1900 5:00:00 AM#
        End If

        ' Para a verificação, retiramos 1 dia da data de término
        Dim dtTrabNot As Date = dtFimNot.AddDays(-1)

        Using rsComp As AdoNetRecordset =
            MyApp.db.ExecuteReader(
                "SELECT hc.NrDia, hc.CodHorarioDia, h.EntradaJornada, h.SaidaJornada" &
                " FROM HorariosComposicao AS hc INNER JOIN Horarios AS h" &
                " ON h.CodHorario = hc.CodHorarioDia" &
                $" WHERE hc.CodHorarioPai = {codHorario}" &
                " AND hc.CodHorarioDia > 0")
            While Not rsComp.EOF
                ' Verificamos se a jornada de trabalho contempla horário noturno
                Dim jorIni As Date = rsComp.Item("EntradaJornada")
                Dim jorFim As Date = rsComp.Item("SaidaJornada")
                ' These comparisons use whole Date values, date part included. For example,
                ' 04:00–13:00 returns True on its entry time, 08:00–23:00 on its exit, and
                ' 08:00–17:00 on every day returns False.
                If jorIni < dtTrabNot _
                OrElse jorIni > dtIniNot Then Return True
                If jorFim > dtIniNot Then Return True
                rsComp.MoveNext()
            End While
        End Using

        Return False

    End Function

    ''' <summary>
    ''' Used both for the worker's own record and for each row of the multiple-link query, which is
    ''' why that query selects exactly these six columns.
    ''' </summary>
    Private Shared Function NovoVinculoTrabalhador(func As IRecordset) As VinculoTrabalhador

        Return New VinculoTrabalhador With {
            .FuncId = CInt(func.FieldVal("FuncionarioID")),
            .Empresa = CShort(func.FieldVal("Empresa")),
            .Matricula = CInt(func.FieldVal("Matricula")),
            .CategTrabalhador = CInt(func.FieldVal("CategTrabalhadorEsocial")),
            .DtAdmissao = CDate(func.FieldVal("Admissao")),
            .DtRescisao = CDate(func.FieldVal("DataRescisao"))}

    End Function

End Class
