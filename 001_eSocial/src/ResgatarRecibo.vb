' Recovers missing eSocial receipt numbers for the selected employer's submitted events by reading
' batch processing return files from a chosen folder. On OK the form checks that an employer, an
' existing folder and at least one event type are chosen. It then runs RecuperarEvento once for
' each checked type. RecuperarEvento gets the events without a receipt through LerEventos, finds
' each event's return file by its batch protocol, extracts the receipt with ObterReciboDeArquivo
' and writes it back, reporting the updated-row count per type.
Imports System.IO
Imports Welralix.Sped
Imports Welralix.Sped.Esocial

Friend Class ResgatarRecibo

    Private Sub ResgatarRecibo_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    Private Sub ResgatarRecibo_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The employer is optional at load; btnOK_Click refuses to continue without one, because
        ' LerEventos reads its company code.
        If MyApp.EmpregadorSelecionado IsNot Nothing Then txtEmpregador.Text = MyApp.EmpregadorSelecionado.ToString()
        txtPasta.Text = MyApp.PastaSaida
    End Sub

    ''' <summary>
    ''' Returns, newest first, events of the given type in the current environment and employer
    ''' whose batch has status 2 and whose receipt is empty or Null; each row carries the event Id
    ''' used inside the return file and the batch's sending protocol.
    ''' </summary>
    Private Function LerEventos(tipoEvento As EsocialTipoEvento) As IRecordset
        Return MyApp.db.ExecuteDataSet("SELECT ev.Id, ev.IdEvento, lot.ProtocoloEnvio " +
                                       "FROM EsocialMsgEventos AS ev " +
                                       "INNER JOIN EsocialMsgLotes as lot ON lot.Id = ev.IdEsocialMsgLote" +
                                       $" WHERE ev.Ambiente = {IdeEvento.Ambiente}" +
                                       $" AND ev.CodEmpresa = {MyApp.EmpregadorSelecionado.CodEmpresaRepresentante}" +
                                       " AND lot.Status = 2" +
                                       $" AND ev.TipoEvento = {CInt(tipoEvento)}" +
                                       " AND (ev.NrRecibo = '' OR ev.NrRecibo Is NULL)" +
                                       " ORDER BY ev.Id DESC", True, Nothing)
    End Function

    ''' <summary>
    ''' Only the first event with a matching Id is used; if there is no event list or that event has
    ''' no inner return, Nothing is returned and the caller skips the update.
    ''' </summary>
    Private Function ObterReciboDeArquivo(file As FileInfo, idEvento As String) As String
        Dim nrRecibo As String = Nothing
        Dim xRoot As XElement
        xRoot = XElement.Load(file.FullName)

        Dim retornoLote As RetornoProcessamentoLote.eSocial = Xml.DeserializeFromXNode(Of RetornoProcessamentoLote.eSocial)(xRoot)
        If retornoLote?.retornoProcessamentoLoteEventos?.retornoEventos?.evento Is Nothing Then Return nrRecibo
        For Each evt In retornoLote?.retornoProcessamentoLoteEventos?.retornoEventos?.evento
            If evt.Id <> idEvento Then
                Continue For
            End If
            If evt.retornoEvento Is Nothing Then
                Exit For
            End If

            ' The inner return is a separate XML node, so it needs its own deserialization to
            ' reach the receipt number.
            With Xml.DeserializeFromXmlNode(Of RetornoEvento.eSocial)(evt.retornoEvento)
                nrRecibo = .retornoEvento?.recibo?.nrRecibo
            End With
            Exit For
        Next

        Return nrRecibo
    End Function

    Private Sub RecuperarEvento(tipoEvento As EsocialTipoEvento)
        Dim dir As New DirectoryInfo(txtPasta.Text)
        Dim nomeEvento As String = Eventos.ObterNome(tipoEvento)
        Dim rs As IRecordset = LerEventos(tipoEvento)
        Dim qtd As Integer
        ' With no pending events the method stops here, so no count message is shown for this
        ' type.
        If rs.RecordCount = 0 Then
            MsgBox($"{nomeEvento}: Não há eventos para atualizar.")
            Exit Sub
        End If
        Dim nrProtocolo As String
        Dim files As FileInfo()
        Dim nrRecibo As String
        While Not rs.EOF
            ' The file name is built from the shortened protocol and the event name as
            ' {protocol}_{name}_RetornoProcessamento.xml; if no file matches, the row is skipped,
            ' and only the first match is read.
            nrProtocolo = GerenciadorLote.ObterNrProtocoloEnvioResumido(rs.FieldVal("ProtocoloEnvio"))
            files = dir.GetFiles($"{nrProtocolo}_{nomeEvento}_RetornoProcessamento.xml")
            If files.Count > 0 Then
                nrRecibo = ObterReciboDeArquivo(files(0), rs.FieldVal("IdEvento"))
                If Not String.IsNullOrEmpty(nrRecibo) Then
                    ' Apostrophes in the receipt are doubled for the SQL literal. The extra
                    ' condition only overwrites a Null receipt or one that sorts lower than the
                    ' new value, and an empty receipt sorts lower than any non-empty one; qtd adds
                    ' the affected-row count.
                    qtd += MyApp.db.ExecuteNonQuery($"UPDATE EsocialMsgEventos SET NrRecibo = '{nrRecibo.Replace("'", "''")}'" +
                                                    $" WHERE Id = {rs.FieldVal("Id")} AND (NrRecibo Is NULL OR NrRecibo < '{nrRecibo.Replace("'", "''")}')")
                End If
            End If
            rs.MoveNext()
        End While

        MsgBox($"{nomeEvento}: Foram atualizados {qtd} registros com sucesso.")
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If MyApp.EmpregadorSelecionado Is Nothing Then
            MsgBox("É necessário escolher um empregador.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If Not Directory.Exists(txtPasta.Text) Then
            MsgBox("É necessário escolher uma pasta existente.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If chk1200.Checked = False And chk1210.Checked = False Then
            MsgBox("É necessário escolher um evento.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If chk1200.Checked Then
            RecuperarEvento(EsocialTipoEvento.InicioPeriodicos)
        End If
        If chk1210.Checked Then
            RecuperarEvento(EsocialTipoEvento.S1210)
        End If
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Close()
    End Sub

End Class
