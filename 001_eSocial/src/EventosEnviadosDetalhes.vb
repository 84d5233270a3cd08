' Shows the details of one sent eSocial event and gives access to its XML files. ExibirDialogo
' loads the event and its batch protocol from the database, fills the form and keeps the event
' type and protocol in two fields. From these it derives the names of the send and return XML
' files. The buttons then show either file in the browser control, open its folder, or zip both
' files into a temp folder. ExibirDialogo must run first, because every handler reads the fields
' and text boxes that it fills.
Imports System.IO
Imports System.IO.Compression

Imports Welralix.DAL

Imports Welralix.Sped.Esocial

Public Class EventosEnviadosDetalhes

#Region " Dados"

    ''' <summary>
    ''' Type of the event shown. ExibirDialogo sets it, and the zip button reuses it to name the
    ''' archive.
    ''' </summary>
    Private mTipoEvento As EsocialTipoEvento
    ''' <summary>
    ''' Send protocol of the batch the event went in, read through the lot join. It is part of every
    ''' file name built here.
    ''' </summary>
    Private mProtocolo As String

#End Region

#Region " Métodos"

    ''' <summary>
    ''' Fills every field before ShowDialog blocks. The button handlers rely on the text boxes and
    ''' the two fields set here.
    ''' </summary>
    Public Sub ExibirDialogo(ByVal idEsocialMsgEvento As Integer)
        Dim ds As AdoNetRecordset

        ds = db.ExecuteDataSet("SELECT ev.TipoEvento, ev.Competencia, ev.IdEvento, " & _
                               "ev.IdRegistroWelralix, ev.DescrRegistroWelralix, " & _
                               "ev.DataHoraProcessamento, ev.NrRecibo, lt.ProtocoloEnvio " & _
                               "FROM EsocialMsgEventos AS ev " & _
                               "INNER JOIN EsocialMsgLotes AS lt " & _
                               "ON ev.IdEsocialMsgLote = lt.Id" & _
                               String.Format(" WHERE ev.Id = {0}", idEsocialMsgEvento), _
                               True, Nothing)

        mTipoEvento = CInt(ds("TipoEvento"))
        mProtocolo = ds("ProtocoloEnvio")

        txtTipo.Text = Eventos.ObterNome(mTipoEvento)
        txtCompetencia.Text = ds("Competencia")
        txtProcessamento.Text = ds("DataHoraProcessamento")

        txtIdEvento.Text = ds("IdEvento")
        txtDescricao.Text = ds("DescrRegistroWelralix")

        txtNrRecibo.Text = ds("NrRecibo")
        txtProtocoloLote.Text = mProtocolo

        ' The folder starts at PastaSaida, but the user can change it with btnSelecionarPasta.
        ' Viewing, opening and zipping read the text box, so they follow that change. The temp zip
        ' folder always stays under PastaSaida.
        txtPastaArquivos.Text = PastaSaida

        ' Both names come from the same protocol and event type and differ only in the
        ' communication stage.
        txtArquivoEnvio.Text = Eventos.MontarNomeArquivoXml(mProtocolo, mTipoEvento, EtapaComunicacao.EnvioLote)
        txtArquivoRetorno.Text = Eventos.MontarNomeArquivoXml(mProtocolo, mTipoEvento, EtapaComunicacao.RetornoProcessamento)

        ShowDialog()
    End Sub

    Private Sub ExibirArquivoXml(ByVal nomeArquivoXml As String)
        Dim caminhoArquivo As String

        ' Clearing the viewer first means a missing file leaves it blank instead of still showing
        ' the previous XML.
        webXml.Navigate("")
        caminhoArquivo = Path.Combine(txtPastaArquivos.Text, nomeArquivoXml)

        If Not (File.Exists(caminhoArquivo)) Then
            MsgBox(String.Format("O arquivo '{0}' não foi encontrado.", caminhoArquivo))

        Else
            webXml.Navigate(caminhoArquivo)
            ' Mono's browser control has no engine and shows nothing: there the desktop's viewer opens the file (xdg-open).
            If Environment.OSVersion.Platform = PlatformID.Unix Then Diagnostics.Process.Start("xdg-open", $"""{caminhoArquivo.Replace("\", "/")}""")

        End If
    End Sub

    Private Sub AbrirLocalArquivoXml(ByVal nomeArquivo As String)
        Dim caminhoArquivo As String

        caminhoArquivo = Path.Combine(txtPastaArquivos.Text, nomeArquivo)
        AbrirLocalArquivo(caminhoArquivo)
    End Sub

    Private Sub AbrirLocalArquivo(ByVal caminhoArquivo As String)
        ' The /select switch opens the folder with the file highlighted. The quotes keep a path
        ' with spaces as one argument. Explorer is Windows's: elsewhere the desktop's file manager
        ' opens the folder (xdg-open).
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Diagnostics.Process.Start("xdg-open", $"""{Path.GetDirectoryName(caminhoArquivo).Replace("\", "/")}""")
            Return
        End If
        Diagnostics.Process.Start("explorer.exe", String.Format("/select,""{0}""", caminhoArquivo))
    End Sub

#End Region

#Region " Eventos"

    Private Sub EventosEnviadosDetalhes_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
        MyBase.Dispose()
    End Sub

    Private Sub btnSelecionarPasta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelecionarPasta.Click
        Dim dialogo As CDialogosComuns

        dialogo = New CDialogosComuns

        ' The picker opens at the current folder. If it is cancelled, the text box keeps its
        ' value.
        dialogo.Diretorio = txtPastaArquivos.Text

        If dialogo.MostrarDialogo(CDialogosComuns.ETipoDialogo.etdProcurarPasta) Then
            txtPastaArquivos.Text = dialogo.Diretorio

        End If
    End Sub

    Private Sub btnVisualizarEnvio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVisualizarEnvio.Click
        ExibirArquivoXml(txtArquivoEnvio.Text)
    End Sub

    Private Sub btnVisualizarRetorno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVisualizarRetorno.Click
        ExibirArquivoXml(txtArquivoRetorno.Text)
    End Sub

    Private Sub btnAbrirLocalEnvio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbrirLocalEnvio.Click
        AbrirLocalArquivoXml(txtArquivoEnvio.Text)
    End Sub

    Private Sub btnAbrirLocalRetorno_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbrirLocalRetorno.Click
        AbrirLocalArquivoXml(txtArquivoRetorno.Text)
    End Sub

    Private Sub btnPrepararParaEnvio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrepararParaEnvio.Click
        Dim colAqrEnvio As List(Of String)
        Dim pastaTemp As String
        Dim nomeZip As String

        colAqrEnvio = New List(Of String)
        ' The archive needs both the send and the return XML. Both are checked before anything is
        ' created, so one missing file stops the process without leaving a partial zip.
        colAqrEnvio.Add(Path.Combine(txtPastaArquivos.Text, txtArquivoEnvio.Text))
        colAqrEnvio.Add(Path.Combine(txtPastaArquivos.Text, txtArquivoRetorno.Text))

        For Each aqrEvento As String In colAqrEnvio
            If Not (File.Exists(aqrEvento)) Then
                MsgBox(String.Format("O arquivo '{0}' não foi encontrado.", aqrEvento))
                Exit Sub
            End If
        Next

        pastaTemp = Path.Combine(PastaSaida, "temp")

        If Not (Directory.Exists(pastaTemp)) Then
            Directory.CreateDirectory(pastaTemp)
        End If

        ' The archive name follows the same pattern with "Xml" as the stage. Replace then swaps
        ' every case-sensitive ".xml" in it for ".zip".
        nomeZip = Eventos.MontarNomeArquivoXml(mProtocolo, mTipoEvento, "Xml")
        nomeZip = nomeZip.Replace(".xml", ".zip")

        nomeZip = Path.Combine(pastaTemp, nomeZip)

        ' ZipArchiveMode.Create fails on an existing file, so an earlier archive for the same
        ' event is deleted first.
        If File.Exists(nomeZip) Then
            File.Delete(nomeZip)
        End If

        Using zipEnv As ZipArchive = ZipFile.Open(nomeZip, ZipArchiveMode.Create)
            For Each aqr As String In colAqrEnvio
                ' Each entry is named only by its file name, so the archive is flat even when the
                ' source folder is nested.
                ZipFileExtensions.CreateEntryFromFile(zipEnv, aqr, Path.GetFileName(aqr), CompressionLevel.Optimal)
            Next
        End Using

        ' Finishes by opening the temp folder with the new archive, ready to be taken from there.
        AbrirLocalArquivo(nomeZip)
    End Sub

#End Region

End Class
