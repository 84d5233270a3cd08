Imports Welralix.Sped.Esocial


Friend Class FolhaHelper

#Region " Declarações "

    Public Enum IndApuracao As SByte
        Nenhum = 0
        ''' <summary>Mensal</summary>
        Mensal = 1
        ''' <summary>Anual</summary>
        Anual = 2
    End Enum

#End Region

#Region " Métodos "

    ''' <summary>
    ''' Any other code falls through and returns 0, which is neither Mensal nor Anual. The
    ''' description and period helpers then return Nothing.
    ''' </summary>
    Public Shared Function IndicativoPeriodoApuracao(ByVal monitorTipoCalculoFeito As String) As IndApuracao
        Select Case monitorTipoCalculoFeito
            Case gcTpCalcFolha, gcTpCalcAdiant
                Return IndApuracao.Mensal
            Case gcTpCalc13Parc2
                Return IndApuracao.Anual
        End Select
    End Function

    Public Shared Function IndicativoPeriodoApuracao(ByVal rotinaAnual As Boolean) As IndApuracao
        Return If(rotinaAnual, IndApuracao.Anual, IndApuracao.Mensal)
    End Function

    Public Shared Function IndicativoPeriodoApuracaoDescricao(ByVal indicativoPeriodoApuracao As IndApuracao) As String
        Select Case indicativoPeriodoApuracao
            Case IndApuracao.Mensal : Return "Mensal"
            Case IndApuracao.Anual : Return "Anual"
        End Select
    End Function

    Public Shared Function PeriodoApuracao(ByVal indicativoPeriodoApuracao As IndApuracao) As String
        Select Case indicativoPeriodoApuracao
            Case IndApuracao.Mensal : Return Helpers.ConvDtPeriodo(MyApp.Competencia.Data)
            Case IndApuracao.Anual : Return Helpers.ConvDtAno(MyApp.Competencia.Data)
        End Select
        Return Nothing
    End Function

    Public Shared Function DescRegistro(ByVal guia As GuiaMensageriaEvento, ByVal rotinaAnual As Boolean) As String

        ' fecharDesc is False because the period text goes inside this record's own brackets.
        Return $"Empregador: {guia.Empregador.NrInscricaoArquivo}" &
            $" [CódEmpresaRepresentante='{guia.CodEmpresaRepresentante}', {DescApur(rotinaAnual, False)}]"

    End Function

    ''' <summary>
    ''' With fecharDesc the text starts with a space and is bracketed, e.g. "
    ''' [PeriodoApuraçãoMensal='...']". Without it the bare pair is returned for embedding inside an
    ''' existing bracket.
    ''' </summary>
    Public Shared Function DescApur(ByVal rotinaAnual As Boolean, Optional ByVal fecharDesc As Boolean = True) As String
        Dim indicativo = IndicativoPeriodoApuracao(rotinaAnual)
        Return DescApur(indicativo, fecharDesc)
    End Function

    Public Shared Function DescApur(ByVal indicativoPeriodoApuracao As IndApuracao, Optional ByVal fecharDesc As Boolean = True) As String
        Dim descricao = IndicativoPeriodoApuracaoDescricao(indicativoPeriodoApuracao)
        Dim periodo = PeriodoApuracao(indicativoPeriodoApuracao)
        If fecharDesc Then
            Return $" [PeriodoApuração{descricao}='{periodo}']"
        Else
            Return $"PeriodoApuração{descricao}='{periodo}'"
        End If
    End Function

    ''' <summary>
    ''' The ByRef outputs are only assigned for tpEvento 2, 3, 5 and 6, so any other type keeps the
    ''' caller's values. Returns False only for tpEvento 3.
    ''' </summary>
    Public Shared Function ApurarQuantidade(ByVal tpEvento As Byte, ByVal indice As Single, ByVal tpSalario As Byte,
                                            ByVal unidades As Single, ByRef qtdRubrica As Single, ByRef fatorRubrica As Single) As Boolean

        ApurarQuantidade = True

        ' CInt rounds the units to the nearest whole number, halves to even, so 90.5 becomes 90.
        ' The factor is the index times 100, e.g. 0.5 gives 50. It is left untouched when the
        ' index is zero or negative.
        If tpEvento = 2 Or tpEvento = 6 Then
            qtdRubrica = ConvMinutosParaDecimal(CInt(unidades))
            If indice > 0 Then fatorRubrica = CDec(indice * 100)
        ElseIf tpEvento = 5 Then
            If tpSalario = 1 Then
                qtdRubrica = CDec(unidades)
            Else
                qtdRubrica = ConvMinutosParaDecimal(CInt(unidades))
            End If
        ElseIf tpEvento = 3 Then
            qtdRubrica = CDec(unidades)
            ApurarQuantidade = False
        End If

    End Function

    ''' <summary>
    ''' <example>Exemplos:
    ''' <para>Se o tipo de folha for folha de pagamento o método retornará 'FOLHA DE PAGAMENTO'.</para>
    ''' <para>Se o tipo de folha for 13 salário - 1a parcela e a matrícula for '0012345' o método retornará '1.PARCELA Do 13.SALARIO - 0012345'</para>
    ''' </example>
    ''' </summary>
    Public Shared Function IdentificacaoDemonstrativo(ByVal tpFolha As TipoFolha, Optional ByVal matricula As String = Nothing) As String

        Dim strIdentificacaoDemonstrativo As String

        Select Case tpFolha
            Case TipoFolha.Folha
                strIdentificacaoDemonstrativo = "FOLHA DE PAGAMENTO"
            Case TipoFolha.Sal13
                strIdentificacaoDemonstrativo = "13.SALARIO"
            Case TipoFolha.Sal13Parcela1
                strIdentificacaoDemonstrativo = "1.PARCELA Do 13.SALARIO"
            Case TipoFolha.Adiantamento
                strIdentificacaoDemonstrativo = "ADIANTAMENTO"
            Case TipoFolha.Plr
                strIdentificacaoDemonstrativo = "PLR"
            Case TipoFolha.Rescisao
                strIdentificacaoDemonstrativo = "RESCISAO"
            Case TipoFolha.Ferias
                strIdentificacaoDemonstrativo = "FERIAS"
            Case TipoFolha.Dissidio
                strIdentificacaoDemonstrativo = "DISSIDIO"
            Case TipoFolha.RescisaoComplementar
                strIdentificacaoDemonstrativo = "RESCISAO COMPLEMENTAR"
            Case Else
                Return Nothing
        End Select

        ' An empty or Nothing matrícula adds no suffix. Unlisted payroll types return Nothing even
        ' when a matrícula is given.
        If Not String.IsNullOrEmpty(matricula) Then
            strIdentificacaoDemonstrativo &= $" - {matricula}"
        End If

        Return strIdentificacaoDemonstrativo

    End Function

    ''' <summary>
    ''' Company data are read first and department data second. A department that is a lotação
    ''' therefore overrides the lotação code, and one that is also an establishment overrides the
    ''' inscription with CNO and the digits of Ident.
    ''' </summary>
    Public Shared Sub IdeEstabLot(ByVal codEmpresa As Short, ByVal codDepto As Integer, ByRef tpInscEstab As SByte, ByRef nrInscEstab As String, ByRef codLotacao As String)

        ' Reset so that a company that is absent or flagged NaoEnviarAoEsocial leaves all three
        ' outputs empty instead of holding the caller's values. tpInscEstab, an SByte, becomes 0.
        tpInscEstab = Nothing
        nrInscEstab = Nothing
        codLotacao = Nothing

        Using rs = MyApp.db.ExecuteDataSet("SELECT Empresa, TipoIdent, Identificacao, TpInscEstab, NrInscEstab FROM Empresas" &
                                           $" WHERE Empresa = {codEmpresa}" &
                                           $" AND NaoEnviarAoEsocial = {DbHelper.BooleanToDbString(False)}", True, Nothing)
            With rs
                If Not .EOF Then
                    tpInscEstab = !TpInscEstab
                    nrInscEstab = ConvStr(!NrInscEstab)
                    ' Without an establishment number the company's own identification is used. A
                    ' TipoIdent outside 1 to 3 keeps the TpInscEstab read from the row.
                    If String.IsNullOrEmpty(nrInscEstab) Then
                        Select Case CInt(!TipoIdent)
                            Case 1 : tpInscEstab = Welralix.Sped.Esocial.TiposInscricao.CNPJ
                            Case 2 : tpInscEstab = Welralix.Sped.Esocial.TiposInscricao.CNO
                            Case 3 : tpInscEstab = Welralix.Sped.Esocial.TiposInscricao.CAEPF
                        End Select
                        nrInscEstab = ConvStr(!Identificacao)
                    End If
                    codLotacao = TabHelper.CodLotacao(True, !Empresa)
                End If
            End With
        End Using

        codDepto = GetCodDepto(codDepto)

        Using rs = MyApp.db.ExecuteDataSet("SELECT TipoIdent, Ident, TipoTomador, TipoLotacaoTrib FROM Departamentos" &
                                           $" WHERE CodDepto = {codDepto}" &
                                           $" AND NaoEnviarAoEsocial = {DbHelper.BooleanToDbString(False)}", True, Nothing)
            If TabHelper.DeptoIsLotacao(rs) Then
                If TabHelper.DeptoIsEstabelecimento(rs) Then
                    tpInscEstab = Welralix.Sped.Esocial.TiposInscricao.CNO
                    nrInscEstab = FiltrarNumeros(rs!Ident)
                End If
                codLotacao = TabHelper.CodLotacao(False, codDepto)
            End If
        End Using

    End Sub

    Public Shared Function FuncDeveEnviar1200_v2_5(ByVal atividade, ByVal dtDeslig, ByVal codMotDeslig) As Boolean

        If CInt(atividade) = 3 Then
            ' A dismissal dated in a month after the competence means the competence month is
            ' reported whatever the reason.
            If DataHora.AnoMes(CDate(dtDeslig)) > MyApp.Competencia.AnoMes Then Return True
            ' Val on an empty code, or one not starting with digits, gives 0. That matches no
            ' listed reason, so the result is False.
            Select Case Val(CStr(codMotDeslig))
                Case 11, 12, 13, 25, 28, 29
                    Return True
                Case 30
                    Return True
            End Select
            Return False
        End If

        Return True

    End Function

    Public Shared Function FuncDeveEnviar1200(ByVal funcId As Integer, ByVal atividade As Short, ByVal dtDeslig As Date,
                                              ByVal codMotDeslig As String, ByVal categTrabalhadorEsocial As Short) As Boolean

        If atividade = 3 Then
            If DataHora.AnoMes(dtDeslig) > MyApp.Competencia.AnoMes Then Return True
            If categTrabalhadorEsocial = 0 Then Return False
            ' Monthly pay is reported for a dismissed worker only when severance is not, so the
            ' two outcomes stay mutually exclusive for the same dismissal.
            Return Not DeveInformarVerbasRescisorias(funcId, categTrabalhadorEsocial, codMotDeslig, dtDeslig)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Se existe de folha de rescisão para o trabalhador no período de apuração vigente, significa que deve ser enviado a evento de verbas rescisórias.
    ''' </summary>
    ''' <returns>False se não deve enviar evento de verbas rescisórias.</returns>
    ''' <remarks>v2.4 não deve ser gerado o evento de verba rescisória quando a data de troca de atividade é 31/05/2016.
    ''' Caso o mesmo funcionario tenha sido contratado após 31/05/2016, em 01/06/2016 não deverá ser gerado o evento de desligamento. Esta folha
    ''' de rescisão na realidade é o desligamento no RH Folha que o sistema gera para que o funcionario passe para o RH Usuário e crie o novo contrato.
    ''' Quando foi passaod a versao 2.5 e deve ser gerada as folhas de rescisão do trabalhador desligado por transferencia paso a ter esse movimento
    ''' de criação do RH Usuário. Portanto no sistema gera a data do dia 01/06/2016, o movimento R e as rubricas pagas e descontadas.
    ''' Isso deve ser considerado para gerar o evento de verbas rescisórias, portanto, deve ser gerado para o primeiro desligamento do trabalhador e não para as folhas geradas juntamente com o contrato. Fica como gerado na versão 2.4
    '''</remarks>
    Public Shared Function DeveInformarVerbasRescisorias(ByVal funcId As Integer, ByVal categTrabalhadorEsocial As Short,
                                                         ByVal codMotDeslig As String, ByVal dtDeslig As Date) As Boolean

        ' Both branches reject dismissals before the employer's periodic-events start date. For
        ' workers with a bond the listed reasons are rejected first.
        If FuncHelper.TrabalhadorComVinculo(categTrabalhadorEsocial) Then
            Select Case Val(codMotDeslig)
                Case 11, 12, 13, 25, 28, 29, 30, 34, 36, 43, 44
                    Return False
            End Select

            If dtDeslig < MyApp.EmpregadorSelecionado.DtInicioEsocialPeriodicos Then Return False
        Else
            If dtDeslig < MyApp.EmpregadorSelecionado.DtInicioEsocialPeriodicos Then Return False

            If categTrabalhadorEsocial <> 721 Then Return False

            ' For category 721, severance is reported only when a payroll of type 6 exists in the
            ' dismissal's year-month. TOP 1 suffices because only existence matters.
            Using rs = MyApp.db.ExecuteDataSet("SELECT TOP 1 Id FROM HistFolha" &
                                               $" WHERE FuncionarioID = {funcId}" &
                                               $" AND {DbHelper.AnoMesToDbString("DataCalculo", DataHora.AnoMes(dtDeslig), "=")}" &
                                               $" AND TipoFolha = {6}", True, Nothing)

                Return (rs.RecordCount > 0)

            End Using
        End If


        Return True

    End Function

    Public Shared Function DeveEnviarBaseFgts(ByVal atividade, ByVal codMotAfast) As Boolean

        If CInt(atividade) = 2 Then
            ' Activity 2 with any other reason falls off the end and returns the default False, so
            ' True is returned only for reasons 1, 3 and 29.
            Select Case Val(CStr(codMotAfast))
                Case 1, 3, 29
                    Return True
            End Select
        Else
            Return False
        End If

    End Function

    ''' <param name="dtPagtoFerias">Ultima Data de Pagamento de Férias.</param>
    ''' <returns>Se o funcionário possui férias na competência</returns>
    Public Shared Function FuncTemDemonstrativoFeriasNoMes(ByVal funcId As Integer, ByRef dtFeriasNoHistorico As Date,
                                                           Optional ByRef dtPagtoFerias As Date = gcdtmZero) As Boolean

        ' dtFeriasNoHistorico keeps the zero date unless True is returned. dtPagtoFerias keeps it
        ' only when no record exists. Omitting dtPagtoFerias discards its value.
        dtFeriasNoHistorico = gcdtmZero
        dtPagtoFerias = gcdtmZero

        Using rs = MyApp.db.ExecuteDataSet("SELECT * FROM FuncionarioFerias" &
                                           $" WHERE FuncionarioID = {funcId}", True, Nothing)

            If rs.RecordCount = 0 Then Return False

            ' Only the first row is read, and the competence test uses the last payment date, not
            ' the vacation start.
            dtPagtoFerias = rs!UltPerFerPagto

            If DataHora.AnoMes(dtPagtoFerias) = MyApp.Competencia.AnoMes Then
                ''#Razão: Para Férias usufruidas X saiu demonstrativo
                Dim dtIni As Date = rs!UltPerFerIni
                Dim dtIniAbono As Date = rs!UltPerFerAbonoIni
                ' The abono start is used when it is set and earlier, so the period is dated from
                ' whichever began first. The result is then moved to day one of that month.
                If DataHora.TemData(dtIniAbono) AndAlso dtIni > dtIniAbono Then
                    dtIni = dtIniAbono
                End If
                ''#Razão: Usar mês de competência da data inicial
                dtFeriasNoHistorico = DataHora.DiaUm(dtIni)
                Return True
            Else
                Return False
            End If

        End Using

    End Function

#End Region

End Class
