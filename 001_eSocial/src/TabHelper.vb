''' <summary>
''' Shared helpers that turn company and department records into eSocial codes and classifications,
''' and build log descriptions for table records.
''' </summary>
Class TabHelper
    Public Shared Function CodLotacao(empresa As Boolean, codNaTabela As Object) As String
        If empresa Then
            Return $"{codNaTabela}"
        Else
            ' Departments get a "D" prefix, so department 15 yields "D15" while company 15 yields
            ' "15".
            Return $"D{codNaTabela}"
        End If
    End Function

    ''' <summary>
    ''' True when TipoTomador is 4, or when it is 2 or 3 and the start of Ident differs from the
    ''' employer's inscription number, compared over that number's length; an exhausted recordset
    ''' gives False.
    ''' </summary>
    Public Shared Function DeptoIsLotacao(depto As IRecordset) As Boolean
        If depto.EOF Then Return False
        Dim tipoTomador As Integer = Val(depto.FieldVal("TipoTomador"))
        If tipoTomador = 4 Then Return True
        If tipoTomador = 2 OrElse tipoTomador = 3 Then
            Dim num As String = MyApp.EmpregadorSelecionado.NrInscricaoArquivo
            Dim tamanho As Integer = Len(num)
            If Left(depto.FieldVal("Ident"), tamanho) <> num Then Return True
        End If
        Return False
    End Function

    Public Shared Function DeptoIsEstabelecimento(depto As IRecordset) As Boolean
        If depto.EOF Then Return False
        ' Only TipoIdent 2 combined with TipoLotacaoTrib 1 counts as an establishment.
        Dim tipoIdent As Integer = depto.FieldVal("TipoIdent")
        If tipoIdent <> 2 Then Return False
        Dim tipoLotacaoTrib As Integer = Val(depto.FieldVal("TipoLotacaoTrib"))
        If tipoLotacaoTrib = 1 Then Return True
        Return False
    End Function

    Public Shared Function DescRegistro(nomeTabela As String, idRegistro As String, nomeRegistro As String, item As ItemFiltro, Optional descComplementar As String = Nothing) As String
        If Not String.IsNullOrEmpty(descComplementar) Then
            ' The separator is added only when there is extra text, so without it the bracket
            ' starts directly with IniValid.
            descComplementar += ", "
        End If
        Return $"{nomeTabela}: {idRegistro}-{nomeRegistro}" +
            $" [{descComplementar}IniValid='{item.TabIniValid}', Operação='{item.TipoOperacao}']"
    End Function
End Class
