Public Module BdAux
    ''' <summary>
    ''' Every Exit Function before a result is set returns False, the Boolean default.
    ''' </summary>
    Public Function BdUsaPadraoNomeHistoria(ByVal caminhoBd As String) As Boolean
        Dim c As Integer
        Dim p As Long
        Dim strNome As String
        Dim strPedaco() As String

        strNome = GetFilePart(caminhoBd)
        ' Assumes a four-character extension such as .MDB; a shorter name makes Left fail.
        strNome = Left(strNome, Len(strNome) - 4) '-- tirra a extensao MDb

        '-- Formato de historia:
        '       Perfil-Descrição-Did-ddmmyyyy-hhmm.MDB
        '-- Formato de historia apenas por data:
        '       Perfil-Descrição-ddmmyyyy-hhmm.MDB

        '-- tenta pegar parte DID
        p = InStrRev(strNome, "-AD-", , vbBinaryCompare)
        If p > 0 Then
            '-- Tem DID. Aqui é formato de historia
            p = p + 3
            ' p now sits on the dash after AD; exactly 13 characters must follow, e.g.
            ' 25122020-1430.
            If (Len(strNome) - p) <> 13 Then Exit Function '-- a parte da Did tem 14 de comprimento

            p = p + 1
            If Not IsNumeric(Mid(strNome, p, 8)) Then Exit Function '-- não é uma data valida

            p = p + 8
            If Mid(strNome, p, 1) <> "-" Then Exit Function '-- nao tem traco, invalido

            p = p + 1
            If Not IsNumeric(Mid(strNome, p, 4)) Then Exit Function '-- não é hora valida

            '-- ok. Parece um nome de perfil do GIP no formato de historia
            BdUsaPadraoNomeHistoria = True

            Exit Function

        End If

        '-- tenta pegar a data
        p = InStrRev(strNome, "-", , vbBinaryCompare)
        If p = 0 Then Exit Function

        Select Case Len(strNome) - p
            ' Only 4, 7 or 9 characters can split into the piece lengths checked below.
            Case 4, 7, 9
                '-- OK
            Case Else
                '-- Não é data, hora ou data e hora
                Exit Function
        End Select

        p = p + 1
        strPedaco = Split(Mid(strNome, p), ".", , vbBinaryCompare)
        If UBound(strPedaco) > 2 Then Exit Function '-- tem PONTOS demais

        '-- verifica cada pedaco
        For c = LBound(strPedaco) To UBound(strPedaco)
            '-- verifica tamanho
            If Len(strPedaco(c)) <> (4.0R / (2.0R ^ c)) Then Exit Function

            '-- se nao for numerico
            If Not IsNumeric(strPedaco(c)) Then Exit Function
        Next c


        '-- ok. Parece um nome de perfil do GIP no formato de historia
        Return True


    End Function

    Public Function BdUsaPadraoNomeCopia(ByVal caminhoBd As String) As Boolean
        Dim strNome As String
        Dim iP As Integer

        '-- Formato básico de cópia
        strNome = GetFilePart(caminhoBd)
        '-- verifica explicitamente o termo "Cópia de"
        If Left(strNome, 9) = "Cópia de " Then
            Return True
        End If
        '-- tira a extensao pra ficar mais facil de validar
        strNome = Left(strNome, Len(strNome) - 4)

        '-- verifica explicitamente a terminação de compactação
        '-- por conveniencia já retorna True, pois não existe um nome que pode ser compactado
        '-- mas não seja tambem uma cópia
        If Right(strNome, 17) = "_AntesCompactacao" Then
            Return True
        End If
        '-- aqui, podemos ter os termos "Cópia" e "Copia" como possibilidades, podendo ser com um espaço
        '-- antes, ou pode ser junto com o restante do nome.
        iP = strNome.IndexOf("Copia", StringComparison.InvariantCultureIgnoreCase)
        If iP >= 0 Then Return True

        iP = strNome.IndexOf("Cópia", StringComparison.InvariantCultureIgnoreCase)
        If iP < 0 Then Return False

        Return True

    End Function

End Module
