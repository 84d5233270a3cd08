' Builds reinstatement events (S2298 schema classes) for employees, one per filter item, in a
' non-periodic-events lot. Each item's IdRegistroWelralix selects a row in Funcionarios and its
' documents row in FuncionarioDocumentos. The reinstatement date from the employee row supplies
' the period of the database record and both dates in the XML. CPF, NIS and registration number
' come from those two rows.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.Helpers
Imports S2298 = Welralix.Sped.Esocial.VersaoCompleta.S2298

Namespace VersaoCompleta
Friend Class Xml2298
    Inherits XmlEventoBase
    Public Sub New()
    End Sub

    Protected Overrides Function GerarXml() As Boolean
        If mGuia.Filtro.Count = 0 Then
            mGuia.MsgRotinaCriacaoXml = "Nenhuma reintegração para enviar."
            Return False
        End If

        mGuia.CriarGerenciadorLote(GrupoEnvio.EventosNaoPeriodicos)

        ' Processing stops at the first item whose employee row is missing, and GerarXml then
        ' returns False. Events added for earlier items are not removed here.
        For Each item As ItemFiltro In mGuia.Filtro
            If Not GerarRegistro(item) Then
                Return False
            End If
        Next

        Return True
    End Function

    Private Function GerarRegistro(item As ItemFiltro) As Boolean
        Dim FuncionarioID As Integer
        FuncionarioID = item.IdRegistroWelralix

        Dim dr As AdoNetRecordset
        dr = db.ExecuteDataSet("SELECT * FROM Funcionarios WHERE FuncionarioID = " & CStr(FuncionarioID), True, Nothing)
        If dr.RecordCount = 0 Then
            Return False
        End If

        Dim drDoc As AdoNetRecordset
        drDoc = db.ExecuteDataSet("SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = " & CStr(FuncionarioID), True, Nothing)

        ' The employee id, not the company code, is the first argument, and the record's period
        ' comes from DtReintegracao through ConvDtPeriodo.
        mGuia.CriarDbEvento(item.IdRegistroWelralix, FuncHelper.DescRegistro(dr, True, Nothing), ConvDtPeriodo(CDate(dr("DtReintegracao"))), FolhaHelper.IndApuracao.Nenhum, 0)

        Dim esoc As New S2298.eSocial
        esoc.evtReintegr = New S2298.eSocialEvtReintegr
        esoc.evtReintegr.Id = mGuia.DbEvento.IdEvento
        esoc.evtReintegr.ideEvento = New S2298.TIdeEveTrab
        esoc.evtReintegr.ideEvento.indRetif = S2298.TIndRetificacao.Normal
        esoc.evtReintegr.ideEvento.tpAmb = IdeEvento.Ambiente
        esoc.evtReintegr.ideEvento.procEmi = IdeEvento.ProcessoEmissao
        esoc.evtReintegr.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor
        esoc.evtReintegr.ideEmpregador = New S2298.TEmpregador
        esoc.evtReintegr.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
        esoc.evtReintegr.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

        esoc.evtReintegr.ideVinculo = New S2298.TIdeVinculoNisObrig
        esoc.evtReintegr.ideVinculo.cpfTrab = ConvStr(drDoc("CPF"))
        esoc.evtReintegr.ideVinculo.nisTrab = FuncHelper.NisTrabalhador(dr, drDoc)
        esoc.evtReintegr.ideVinculo.matricula = FuncHelper.MatriculaTrabalhador(dr)

        esoc.evtReintegr.infoReintegr = New S2298.eSocialEvtReintegrInfoReintegr
        ' tpReint, indPagtoJuizo and indRetif are fixed values. Only the dates vary per employee,
        ' and dtEfetRetorno and dtEfeito get the same date.
        esoc.evtReintegr.infoReintegr.tpReint = 9
        esoc.evtReintegr.infoReintegr.dtEfetRetorno = CDate(dr("DtReintegracao"))
        esoc.evtReintegr.infoReintegr.dtEfeito = CDate(dr("DtReintegracao"))
        esoc.evtReintegr.infoReintegr.indPagtoJuizo = "N"

        mGuia.GerenciadorLote.AdicionarEvento(esoc, mGuia.DbEvento)

        Return True
    End Function
End Class
End Namespace
