''' <summary>
''' Codes are six digits: a four-digit department followed by a two-digit section. Section 00 stands
''' for the department itself. As an integer a code is depto * 100 + secao.
''' </summary>
Module modDepto

    Private Const mcstrNomeModulo As String = "modDepto"

    Const mcBaseSecao = 100
    Const mcFormatoDepto = "000000"

    Public Const gcDeptoLen As Short = 4
    Public Const gcSecaoLen As Short = 2
    Public Const gcDeptoSecaoLen As Short = gcDeptoLen + gcSecaoLen


    ''--------------------------------------------------------------------------------
    ''
    '' Extrai a parte Depto de um campo Depto+Secao
    ''
    '' Entrada: DeptoSecao
    ''
    '' Retorno: Depto
    ''
    ''--------------------------------------------------------------------------------
    ''
    Public Function GetDeptoPart(ByRef DeptoSecao As String) As String
        GetDeptoPart = Left(DeptoSecao, gcDeptoLen)
    End Function

    Public Function GetCodDeptoPart(ByVal CodDepto As Integer) As Integer
        ' 123405 \ 100 gives department 1234.
        GetCodDeptoPart = CodDepto \ mcBaseSecao
    End Function

    ''--------------------------------------------------------------------------------
    ''
    '' Extrai a parte Secao de um campo Depto+Secao
    ''
    '' Entrada: DeptoSecao
    ''
    '' Retorno: Secao
    ''
    ''--------------------------------------------------------------------------------
    ''
    Public Function GetSecaoPart(ByRef DeptoSecao As String) As String
        GetSecaoPart = Right(DeptoSecao, gcSecaoLen)
    End Function

    Public Function GetCodSecaoPart(ByVal CodDepto As Integer) As Integer
        ' 123405 Mod 100 gives section 5.
        GetCodSecaoPart = CodDepto Mod mcBaseSecao
    End Function

    ''--------------------------------------------------------------------------------
    ''
    '' Extrai a parte depto de um campo Depto+Secao
    ''
    '' Entrada: DeptoSecao
    ''
    '' Retorno: Depto
    ''
    ''--------------------------------------------------------------------------------
    ''
    Public Function GetDepto(ByRef DeptoSecao As String) As String
        GetDepto = Left(DeptoSecao, gcDeptoLen) & "00"
    End Function

    Public Function GetCodDepto(ByVal CodDepto As Integer) As Integer
        ' Zeroes the section: 123405 gives 123400, the department's own code.
        GetCodDepto = (CodDepto \ mcBaseSecao) * mcBaseSecao
    End Function

    ''--------------------------------------------------------------------------------
    ''
    '' Extrai a parte do depto de fim de um campo Depto+Secao
    ''
    '' Entrada: DeptoSecao
    ''
    '' Retorno: Depto
    ''
    ''--------------------------------------------------------------------------------
    ''
    Public Function GetDeptoFim(ByRef DeptoSecao As String) As String
        ' Upper bound of a department's range: "123405" gives "123499".
        GetDeptoFim = Left(DeptoSecao, gcDeptoLen) & "99"
    End Function

    Public Function GetCodDeptoFim(ByVal CodDepto As Integer) As Integer
        ' Together with GetCodDepto this gives the inclusive range of a department and all its
        ' sections: 123405 gives 1235, then 123499.
        CodDepto = (CodDepto \ mcBaseSecao) + 1
        GetCodDeptoFim = (CodDepto * mcBaseSecao) - 1
    End Function

    ''--------------------------------------------------------------------------------
    ''
    '' Extrai a parte Secao de um campo Depto+Secao
    ''
    '' Entrada: DeptoSecao
    ''
    '' Retorno: True, Depto+Secao tem uma parte Secao
    ''          False, a seção esta vazia
    ''
    ''--------------------------------------------------------------------------------
    ''
    Public Function IsSecao(ByRef DeptoSecao As String) As Boolean
        IsSecao = Right(DeptoSecao, gcSecaoLen) <> "00"
    End Function

    Public Function IsCodSecao(ByVal CodDepto As Integer) As Boolean
        IsCodSecao = CodDepto Mod mcBaseSecao <> 0
    End Function

    ''--------------------------------------------------------------------------------
    ''
    '' Formata um valor de depto+secao para gravação na tabela.
    ''
    '' Entrada: DeptoSecao
    ''
    '' Retorno: Depto+Secao no formato numérico, com o seguinte formato 0000ss, onde
    ''          DD + Seção, 2 digitos para depto 2 para seção
    ''
    ''--------------------------------------------------------------------------------
    ''
    Public Function FormatarDeptoStr(ByRef DeptoSecao As String, Optional ByVal RetornarZerado As Boolean = False) As String
        Dim sAuxCodDepto As Integer

        ' Val reads only leading digits and Abs drops a minus sign, so non-numeric text becomes 0.
        sAuxCodDepto = Math.Abs(Val(DeptoSecao))

        FormatarDeptoStr = FormatarDepto(sAuxCodDepto, RetornarZerado)
    End Function

    ''--------------------------------------------------------------------------------
    ''
    '' Formata um valor de depto+secao para gravação na tabela.
    ''
    '' Entrada: DeptoSecao
    ''
    '' Retorno: Depto+Secao no formato numérico string, com o seguinte 
    ''          formato 0000ss, onde
    ''          DD + Seção, 2 digitos para depto 2 para seção
    ''
    ''--------------------------------------------------------------------------------
    ''
    Public Function FormatarDepto(ByVal CodDepto As Integer, Optional ByVal RetornarZerado As Boolean = False) As String
        Dim sAuxCodDepto As String

        ' Zero returns Nothing rather than an empty string, unless RetornarZerado is set, which
        ' gives "000000".
        If CodDepto = 0 And Not RetornarZerado Then
            Exit Function
        End If

        ' Values under 100 are taken as a department alone: 12 becomes 1200, formatted "001200".
        If CodDepto < mcBaseSecao Then
            CodDepto *= mcBaseSecao
        End If

        sAuxCodDepto = Vb6Format(CodDepto, mcFormatoDepto)

        ' Codes longer than six digits keep their first six: 1234567 gives "123456".
        If Len(sAuxCodDepto) > gcDeptoSecaoLen Then
            sAuxCodDepto = Left(sAuxCodDepto, gcDeptoSecaoLen)
        End If

        FormatarDepto = sAuxCodDepto
    End Function

End Module
