' Formats and cleans text and numbers for display and fixed-width output: loose number parsing,
' padding, removal of punctuation and accents, CPF/CNPJ masks and substring extraction.
' CampoSemEdicao chains SubstituirNulosPorEspacos, Filtro and a punctuation filter. EditarNumero
' and edtf share the gcstrMask numeric mask. All members are Shared and keep no state.
Imports System.Text

Friend Class Edicao

    Const mcstrEspaco As String = " "

    Public Const gcstrMask As String = "###,###,##0.00"

    ''' <summary>
    ''' Replaces {0}, {1}, … in BaseMsg with the arguments in order. With no arguments the loop does
    ''' not run, and BaseMsg comes back unchanged.
    ''' </summary>
    Public Shared Function BuildMsg(ByRef BaseMsg As String, ParamArray Args() As Object) As String
        Dim strMsg As String
        Dim strParam As String
        Dim i As Integer

        strMsg = BaseMsg

        For i = LBound(Args) To UBound(Args)
            strParam = "{" & CStr(i) & "}"
            strMsg = Replace(strMsg, strParam, Args(i))
        Next

        BuildMsg = strMsg
    End Function


    ''' <summary>
    ''' Reads a number out of free text. It checks only the low byte of each UTF-16 character (every
    ''' second byte), blanks whatever isn't part of a number, and lets Val skip the spaces.
    ''' </summary>
    Public Shared Function StringToDouble(ByVal inputString As String) As Double

        Dim i, iSize, DecimalPosition As Integer
        Dim NumDec As Boolean
        Dim bytes() As Byte
        bytes = System.Text.Encoding.Unicode.GetBytes(inputString)

        iSize = UBound(bytes)
        DecimalPosition = - 1

        For i = 0 To iSize Step 2

            Select Case bytes(i)
                Case eASCII.ZERO To eASCII.NINE
                    NumDec = True
                ' Each comma or dot is blanked, and only the last one seen becomes the decimal
                ' point. So "R$ 1.234,56" turns into "    1 234.56" and yields 1234.56.
                Case eASCII.COMMA, eASCII.DOT
                    bytes(i) = eASCII.SPACE
                    DecimalPosition = i
                    NumDec = True
                ' A dash survives only before any digit or separator, giving a leading minus: "-5"
                ' yields -5. In "12-3" the dash is blanked, and Val reads 123.
                Case eASCII.DASH
                    If NumDec Then
                        bytes(i) = eASCII.SPACE
                    End If
                    NumDec = True
                Case Else
                    bytes(i) = eASCII.SPACE
            End Select

        Next i

        If Not DecimalPosition < 0 Then
            bytes(DecimalPosition) = eASCII.DOT
        End If

        Return Val(System.Text.Encoding.Unicode.GetString(bytes))

    End Function

    ''' <summary>
    ''' Parses loosely with StringToDouble and then applies the mask, so "1234,5" becomes 1234.5
    ''' shown with grouping and two decimals.
    ''' </summary>
    Public Shared Function EditarNumero(ByVal inputString As String) As String
        EditarNumero = Format(StringToDouble(inputString), gcstrMask)
    End Function

    Public Shared Function GetVal(ByRef Valor As String) As Double
        If IsNumeric(Valor) Then
            GetVal = CDbl(Valor)
        Else
            GetVal = 0
        End If
    End Function

    ''' <summary>
    ''' Left-pads Campo to NrCasas with Caracter and keeps only the rightmost NrCasas characters.
    ''' (5, "0", "42") gives "00042", and (3, "0", "12345") gives "345". A zero with zero padding
    ''' becomes all spaces unless ImprimirZero is set.
    ''' </summary>
    Public Shared Function PEsq(ByVal NrCasas As Integer, ByVal Caracter As String, ByVal Campo As String, Optional ByVal ImprimirZero As Boolean = False) As String
        Dim TempCampo As String

        TempCampo = Trim(Campo)

        If TempCampo = "0" And Caracter = "0" And Not ImprimirZero Then
            TempCampo = mcstrEspaco
            Caracter = mcstrEspaco
        End If

        PEsq = Right(New String(Caracter, NrCasas) & TempCampo, NrCasas)
    End Function

    ''' <summary>
    ''' Writes a value as cents, zero-padded to NrCasas, with an optional separator. For 12.5,
    ''' NrCasas 8 and ",": 1250, then "00001250", then "000012,50", then the last 8 characters,
    ''' "00012,50". So a separator costs one leading digit.
    ''' </summary>
    Public Shared Function ValorEmTextoParaEnvio(ByVal NrCasas As Short, ByVal Valor As Decimal, Optional ByVal Separador As String = "") As String
        Dim ValorAuxiliar As Decimal
        Dim Resultado As String

        ValorAuxiliar = Math.Round(Valor, 2)
        ValorAuxiliar = Int(ValorAuxiliar * 100)
        Resultado = Format(ValorAuxiliar, "")
        Resultado = Right(New String("0"c, NrCasas) & Resultado, NrCasas)

        Return Right(Left(Resultado, Len(Resultado) - 2) & Separador & Right(Resultado, 2), NrCasas)
    End Function

    ''' <summary>
    ''' Right-aligns the masked value in Tamanho characters with leading spaces. A value already
    ''' wider than Tamanho is returned whole, not cut.
    ''' </summary>
    Public Shared Function edtf(ByVal Tamanho As Integer, ByRef Valor As Decimal) As String
        Dim AuxString As String = Nothing
        Dim strValor As String
        strValor = Format(Valor, gcstrMask)

        If Tamanho < Len(strValor) Then
        Else
            AuxString = Space(Tamanho - Len(strValor))
        End If
        edtf = AuxString & strValor

    End Function

    ''' <summary>
    ''' Nulls become spaces, Filtro maps accented letters, then spaces and : . , / - \ _ ; are
    ''' dropped, so "123.456.789-09" becomes "12345678909". An empty result is Nothing rather than
    ''' "".
    ''' </summary>
    Public Shared Function CampoSemEdicao(ByVal campo As String) As String
        Dim i As Short
        Dim campoEditado As String

        campoEditado = Edicao.Filtro(Edicao.SubstituirNulosPorEspacos(campo))
        For i = 1 To Len(campoEditado)
            If InStr(" :.,/-\_;", Mid(campoEditado, i, 1)) = 0 Then
                CampoSemEdicao = CampoSemEdicao & Mid(campoEditado, i, 1)
            End If
        Next i
    End Function

    Public Shared Function SubstituirNulosPorEspacos(ByVal inputString As String) As String
        Dim i, NumCaracteres As Integer

        NumCaracteres = Len(inputString)

        For i = 1 To NumCaracteres
            If Asc(Mid(inputString, i, 1)) = 0 Then
                Mid(inputString, i, 1) = " "
            End If
        Next

        SubstituirNulosPorEspacos = inputString
    End Function

    ''' <summary>
    ''' Each character found in PadraoIn is swapped for the character at the same position in
    ''' PadraoOut. Characters not found are kept.
    ''' </summary>
    Public Shared Function Filtro(ByVal inputString As String) As String
        Dim i, Resultado As Integer
        Dim PadraoIn, PadraoOut, TempString As String

        PadraoIn = "ÁáÀàÂâÃãÄäÅåÉéÈèÊêËëÍíÌìÎîÏïÓóÒòÔôÕõÖöÚúÙùÛûÜüÇçªº¦'`§µ€"
        PadraoOut = "AaAaAaAaAaAaEeEeEeEeIiIiIiIiOoOoOoOoOoUuUuUuUuCc.." & _
                    "!  .AC"

        TempString = inputString
        For i = 1 To Len(TempString)
            Resultado = InStr(PadraoIn, Mid(TempString, i, 1))
            If Resultado <> 0 Then
                Mid(TempString, i, 1) = Mid(PadraoOut, Resultado, 1)
            End If
        Next i
        Filtro = TempString
    End Function

    ''' <summary>
    ''' Valor is late-bound. Zero returns Nothing and other values come back as text. Any error in
    ''' the comparison, such as a non-numeric string, also returns Nothing.
    ''' </summary>
    Public Shared Function OmitirZero(ByVal Valor) As String

        On Error GoTo L0
        If Valor = 0 Then
            Return Nothing
        End If
        Return Valor
        L0:
        Return Nothing

    End Function

    ''' <summary>
    ''' Stripping to digits first means an already punctuated number is formatted the same as bare
    ''' digits; FormatarCnpj works the same way.
    ''' </summary>
    Public Shared Function FormatarCpf(ByVal cpf As String) As String
        cpf = LimparFormatoNumerico(cpf)
        Return Vb6Format(cpf, "!@@@\.@@@\.@@@\-@@")
    End Function
    Public Shared Function FormatarCnpj(ByVal cnpj As String) As String
        cnpj = LimparFormatoNumerico(cnpj)
        Return Vb6Format(cnpj, "!@@\.@@@\.@@@\/@@@@\-@@")
    End Function
    Public Shared Function LimparFormatoNumerico(ByVal numeroFormatado As String) As String
        Dim unformattedValue As New StringBuilder(numeroFormatado.Length)

        For Each c As Char In numeroFormatado.ToCharArray
            If Char.IsDigit(c) Then
                unformattedValue.Append(c)
            End If
        Next

        Return unformattedValue.ToString
    End Function
    ''' <summary>
    ''' Returns the text between the first inicio and the next fim after it: "&lt;a&gt;x&lt;/a&gt;"
    ''' with "&lt;a&gt;" and "&lt;/a&gt;" gives "x". An empty origem, a missing inicio or a missing
    ''' fim gives an empty string.
    ''' </summary>
    Public Shared Function ExtrairTexto(origem As String, inicio As String, fim As String) As String

        If String.IsNullOrEmpty(origem) Then
            Return String.Empty
        End If

        Dim indiceInicio As Integer = origem.IndexOf(inicio)

        If indiceInicio < 0 Then
            Return String.Empty
        End If

        indiceInicio += inicio.Length

        Dim indiceFim As Integer = origem.IndexOf(fim, indiceInicio)

        If indiceFim < indiceInicio Then
            Return String.Empty
        End If

        Return origem.Substring(indiceInicio, indiceFim - indiceInicio)

    End Function

    ''' <summary>
    ''' Truncates toward zero: 2.679 at 2 places goes to 267.9, then 267, then 2.67. -2.679 gives
    ''' -2.67.
    ''' </summary>
    Public Shared Function TruncarCasas(ByVal valor As Decimal, Optional casasDecimais As Integer = 2) As Decimal
        ' Retorna o valor truncado no número de casas decimais informado
        Dim fatorDeTruncamento As Decimal = 10 ^ casasDecimais
        Dim valorTruncado As Decimal = Decimal.Truncate(valor * fatorDeTruncamento)
        Return (valorTruncado / fatorDeTruncamento)
    End Function

End Class
