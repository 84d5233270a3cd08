' Reads up to NumeroItensMenu entries from the MRU section of the given INI file under keys 1, 2,
' 3 and so on, stopping at the first empty value. When ItemAdicionar is given, it becomes entry 1:
' an existing case-insensitive match is moved up, or else the others are pushed down, and the list
' is written back. The menu items are then relabeled and the top entry is returned.
Option Explicit On

''' --------------------------------
''' <summary>
''' Classe de gerência de arquivos recentes em cima do arquivo INI.
''' </summary>
Friend Class CRecentes

    ''' --------------------------------
    ''' <summary>
    ''' Acrescenta um item e ressegna o menu de recentes
    ''' </summary>
    Public Function Execute(ByVal NomeArqINI As String, ByRef MenuObject As ToolStripMenuItem, _
            Optional ByVal ItemAdicionar As String = "", Optional ByVal NumeroItensMenu As Int16 = 9) As String


        Dim astrRecentes() As String
        Dim iRecente As Int16
        Dim iRecentes As Int16
        Dim bAdicionarItem As Boolean

        Dim sItem As String
        Dim iRemover As Int16

        ReDim astrRecentes(NumeroItensMenu - 1)

        bAdicionarItem = Len(ItemAdicionar) <> 0

        Dim objINI As New CAdmINI

        'Pega os recentes armazenados
        With objINI
            .NomeArquivo = NomeArqINI
            .NomeSecao = "MRU"

            For iRecente = 0 To NumeroItensMenu - 1
                astrRecentes(iRecente) = .ObterValorString(iRecente + 1, Nothing)
                If Len(astrRecentes(iRecente)) = 0 Then
                    Exit For
                End If
            Next iRecente
        End With

        ' After the loop, iRecente is the number of entries read: the index of the first empty
        ' one, or NumeroItensMenu when all were filled, since the For variable ends one past its
        ' limit.
        iRecentes = iRecente

        If bAdicionarItem Then

            'Adiciona o arquivo corrente aos recentes
            If iRecentes > 0 Then

                'Compara com o arquivo corrente
                sItem = UCase(ItemAdicionar)

                'Se não for o item de cima, cria mais um 
                'e envia todos pra baixo
                iRemover = -1
                If UCase(astrRecentes(0)) <> sItem Then

                    'Procura pela repetição
                    For iRecente = 1 To iRecentes - 1
                        If UCase(astrRecentes(iRecente)) = sItem Then
                            iRemover = iRecente
                            Exit For
                        End If
                    Next

                    ' With no duplicate, the list grows by one up to the limit and the last slot
                    ' is overwritten; with 9 of 9 entries, the first 8 shift down and the old 9th
                    ' is lost. A duplicate at index 3 instead has indexes 0 to 2 shift down over
                    ' it.
                    If iRemover < 0 Then
                        If iRecentes < NumeroItensMenu Then iRecentes = iRecentes + 1
                        iRemover = iRecentes - 1
                    End If

                    For iRecente = iRemover To 1 Step -1
                        If iRecente <= NumeroItensMenu - 1 Then
                            astrRecentes(iRecente) = astrRecentes(iRecente - 1)
                        End If
                    Next iRecente
                End If
            Else
                iRecentes = iRecentes + 1
            End If
            astrRecentes(0) = ItemAdicionar
        End If

        'Salva arquivos
        For iRecente = 0 To iRecentes - 1
            ' The INI file is only rewritten when an item was added; a call without one just
            ' refreshes the menu.
            If bAdicionarItem Then
                objINI.GravarValorString(iRecente + 1, astrRecentes(iRecente))
            End If
            ' Menu items are added as needed but never removed, so items past the current count
            ' keep their old text.
            If iRecente > MenuObject.DropDownItems.Count - 1 Then
                MenuObject.DropDownItems.Add("")
            End If
            MenuObject.DropDownItems(iRecente).Text = "&" & iRecente + 1 & " " & FormsShared.HandleAmpersand(astrRecentes(iRecente), True)
        Next iRecente

        If iRecentes = 0 Then
            Execute = vbNullString
        Else
            Execute = astrRecentes(0)
        End If

    End Function
End Class
