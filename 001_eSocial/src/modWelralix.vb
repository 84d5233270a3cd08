Option Explicit On 

Module modWelralix
    Private Const mcstrNomeModulo As String = "modWelralix"

    Function CamposForamValidados(ByVal Tela As Form, Optional ByVal BotaoDefault As Button = Nothing) As Boolean
        ' ******************************************************************************************
        ' Rotina:                   CamposForamValidados
        ' **************************************************************************************
        ' Essa rotina verifica se todos os controles dentro de Form foram validados e, caso
        ' contrário, retorna False.
        ' Exemplo de uso:
        ' If CamposForamValidados(Me) Then ...
        ' **************************************************************************************
        ' 1. Se o controle ativo já é o botão default considera-se que todos os campos foram validados e retorna True
        ' 2. Se a validação da tela falhar retorna False
        ' ******************************************************************************************

        ' O Validate é chamado antes de mover o foco para o botão default, para que os valores
        ' digitados pelo usuário já estejam atualizados antes da gravação.

        If Tela.ActiveControl Is BotaoDefault Then
            Return True
        End If
        ' Validate raises Validating for the control losing focus. A handler that cancels makes it
        ' return False, and focus stays where it is.
        If Not Tela.Validate Then
            Return False
        End If

        ' Focus moves to the default button and DoEvents pumps messages, so the focus change and
        ' its events finish before the caller saves. With no button given, focus stays put.
        If Not BotaoDefault Is Nothing Then BotaoDefault.Focus()
        Application.DoEvents()

        Return True
    End Function

    ''' <summary>
    ''' Returns at the first open form with that name, even when visibility is required and that
    ''' form is hidden. formRef is set only on a True result and left unchanged otherwise. No match
    ''' returns False.
    ''' </summary>
    Function JanelaEstaCarregada(ByVal nomeJanela As String, Optional ByVal verificaSeEstaVisivel As Boolean = False, Optional ByRef formRef As Form = Nothing) As Boolean
        Dim achei As Boolean = False

        For Each frm As Form In Application.OpenForms
            If frm.Name = nomeJanela Then
                If verificaSeEstaVisivel Then
                    If frm.Visible Then achei = True
                Else
                    achei = True
                End If

                If achei Then
                    formRef = frm
                End If

                Return achei
            End If
        Next
    End Function

    Sub SelTextBox(ByVal textControl As TextBox)
        ' Errors are ignored, so a Nothing control does nothing.
        On Error Resume Next
        textControl.SelectAll()
    End Sub

    Sub SelTextBox(ByVal textControl As Object)
        On Error Resume Next
        ' A control that is not a TextBox fails the cast and is silently ignored.
        CType(textControl, TextBox).SelectAll()
    End Sub

    Function Percentagem(ByVal Porção As Double, ByVal Total As Double, Optional ByVal NãoPassarDe100 As Boolean = False) As Single
        ' A zero Total returns 0 instead of dividing. Example: 3 of 4 gives 75, and 5 of 4 gives
        ' 125, or 100 when capped. Only the upper bound is capped.
        If Total = 0 Then Return 0
        Percentagem = CSng(Porção / Total * 100)

        If NãoPassarDe100 Then
            If Percentagem > 100 Then Percentagem = 100
        End If

        Return Percentagem
    End Function
    Function CsvSplit(ByRef RecordText As String, ByRef Delim As String, Optional ByRef Qualif As String = "") As String()
        If Len(Qualif) = 0 Then
            ' se não informou caracterer que qualifica os campos, roda o split normal do VB
            ' Obs.: pode ser usado para separar o próprio Qualificador
            CsvSplit = Split(RecordText, Delim)
        Else
            ' Plano: 1. Troca provisoriamente por vbCr os delimitadores que estão fora dos
            ' campos qualificados (fora dos qualificadores, posições pares do array).

            Dim strManip As String
            Dim strQualifDuplo As String
            Dim vetManip() As String
            Dim i As Integer

            ' Splitting on the qualifier puts text outside qualified fields at even indices and
            ' text inside at odd ones, while qualifiers are balanced. Example with comma and
            ' quote: a,"b,c",d gives [a,] [b,c] [,d]. Only the even pieces get their commas
            ' swapped for vbCr, so the inner comma survives. A doubled qualifier yields an empty
            ' even piece, which keeps the parity.
            vetManip = Split(RecordText, Qualif)
            For i = LBound(vetManip) To UBound(vetManip) Step 2
                vetManip(i) = Replace(vetManip(i), Delim, vbCr)
            Next i
            ' repõe os qualificadores, que foram retirados no split
            strManip = Join(vetManip, Qualif)

            ' 2. Executa o split padrão com os delimitadores temporariamente neutros
            ' Obs.: posso ter varios delimitadores neutros
            vetManip = Split(strManip, vbCr)

            ' 3. Retira o qualificador dos campos e corrige qualificadores internos
            ' Regra a: retirar qualificador apenas se ele estiver no início e no fim do campo;
            ' Regra b: dentro do campo, duas ocorrências de qualificador valem 1.
            ' Parte a: retirando qualificador externo ao campo 
            strQualifDuplo = Qualif & Qualif
            ' Example: "x""y" first loses its outer qualifiers to become x""y, then the doubled
            ' pair becomes x"y.
            For i = LBound(vetManip) To UBound(vetManip)
                If Left(vetManip(i), 1) = Qualif Then
                    ' Se tem qualificador no inicio
                    If Right(vetManip(i), 1) = Qualif Then
                        ' Se tem qualificador no fim
                        vetManip(i) = Mid(vetManip(i), 2, Len(vetManip(i)) - 2)
                    End If
                End If
                ' Parte b: tratando o qualificador quando dentro do campo 
                vetManip(i) = Replace(vetManip(i), strQualifDuplo, Qualif)
            Next i

            ' The result holds exactly as many fields as the vbCr split produced.
            ReDim Preserve CsvSplit(0 To vetManip.Length - 1)
            Array.Copy(vetManip, CsvSplit, vetManip.Length)
        End If
    End Function


End Module
