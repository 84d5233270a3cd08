''' <summary>
''' Reads and writes keys of section NomeSecao in file NomeArquivo through the ANSI profile
''' functions. Both fields must be set first. The API gets copies of the strings, and "" for Nothing:
''' Mono hands every string argument of a Declare back converted and cannot pass Nothing.
''' </summary>
Friend Class CAdmINI
    Private Const mcstrNomeModulo As String = "CAdmINI"
    Public NomeArquivo As String
    Public NomeSecao As String

    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (
    ByVal lpApplicationName As String,
    ByVal lpKeyName As String,
    ByVal lpString As String,
    ByVal lpFileName As String) As Integer

    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (
    ByVal lpApplicationName As String,
    ByVal lpKeyName As String,
    ByVal lpDefault As String,
    ByVal lpReturnedString As String,
    ByVal nSize As Integer,
    ByVal lpFileName As String) As Integer

    Public Sub ExcluirEntrada(ByRef rstrNomeChave As String)
        ' A null value deletes the key; a null key as well deletes the whole section.
        WritePrivateProfileString(NomeSecao, rstrNomeChave, vbNullString, NomeArquivo)
    End Sub

    Public Sub ExcluirSecao()
        WritePrivateProfileString(NomeSecao, vbNullString, vbNullString, NomeArquivo)
    End Sub

    Public Function ObterEntradas(ByRef NomeChaves() As String) As Short
        Dim NumChaves As Short
        Dim NumBytes As Short
        Dim intNumBytesRet As Short
        Dim lngCont As Short
        Dim lngPos As Short
        Dim lngPosAnt As Short
        Dim bufTemp As String

        ' The API returns size - 2 when the key list was cut off, so the buffer grows by 256 until
        ' it fits; a full 256-byte buffer returns 254. Short counters limit the buffer to 32767.
        Do
            NumBytes = NumBytes + 256
            bufTemp = Space(NumBytes)
            intNumBytesRet = GetPrivateProfileString(NomeSecao, vbNullString, "None", bufTemp, NumBytes, NomeArquivo)
        Loop Until intNumBytesRet <> NumBytes - 2

        If intNumBytesRet > 0 Then
            NumChaves = 0
            lngPosAnt = 1
            lngPos = InStr(lngPosAnt, bufTemp, vbNullChar)

            ' Names are separated by null characters and the list ends with two, so the empty
            ' entry between them stops the loop. An empty section leaves NomeChaves untouched and
            ' returns 0.
            Do While lngPos - lngPosAnt > 0
                NumChaves = NumChaves + 1
                ReDim Preserve NomeChaves(0 To NumChaves - 1)
                NomeChaves(NumChaves - 1) = Mid(bufTemp, lngPosAnt, lngPos - lngPosAnt)
                lngPosAnt = lngPos + 1
                lngPos = InStr(lngPosAnt, bufTemp, vbNullChar)
            Loop
        End If

        ObterEntradas = NumChaves
    End Function

    Public Function ObterValorLong(ByRef NomeChave As String, ByVal ValorPadrao As Integer) As Integer
        ' Val reads leading digits only: "12abc" gives 12, and text that does not start with a
        ' number gives 0, not ValorPadrao.
        ObterValorLong = Val(ObterValorString(NomeChave, CStr(ValorPadrao)))
    End Function

    Public Function ObterValorString(ByRef NomeChave As String, Optional ByRef ValorPadrao As String = Nothing) As String
        Dim NumBytes As Short
        Dim intNumBytesRet As Short
        Dim inc As Short
        Dim bufTemp As String
        ' A single cut-off value returns size - 1. When the section or the key is null a list
        ' comes back, which is cut off at size - 2.
        inc = If(NomeSecao Is Nothing OrElse NomeChave Is Nothing, 2, 1)

        Do
            NumBytes = NumBytes + 256
            bufTemp = Space(NumBytes)
            intNumBytesRet = GetPrivateProfileString((NomeSecao), (NomeChave), ValorPadrao & "", bufTemp, NumBytes, (NomeArquivo))
        Loop Until intNumBytesRet <> NumBytes - inc

        If intNumBytesRet > 0 Then
            ObterValorString = Left(bufTemp, intNumBytesRet)
        Else
            ObterValorString = vbNullString
        End If
    End Function

    Public Sub GravarValorLong(ByRef NomeChave As String, ByVal ValorChave As Integer)
        GravarValorString(NomeChave, CStr(ValorChave))
    End Sub

    Public Sub GravarValorString(ByRef NomeChave As String, ByRef ValorChave As String)
        WritePrivateProfileString((NomeSecao), (NomeChave), ValorChave & "", (NomeArquivo))
    End Sub
End Class
