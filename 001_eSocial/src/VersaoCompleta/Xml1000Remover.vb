' Builds one S1000 employer-information event, sent as an inclusion, and queues it. Its
' registration data comes from the Empresas row of mGuia.CodEmpresaRepresentante, while the name
' is fixed to "RemoverEmpregadorDaBaseDeDadosDaProducaoRestrita" and the tax class to "00".
' GerarXml creates the table-event lote first, because GerarRegistro ends by handing the event to
' mGuia.GerenciadorLote. Inside GerarRegistro, CriarDbEvento must run before the event Id is read
' from mGuia.DbEvento.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoCompleta

Namespace VersaoCompleta
Friend Class Xml1000Remover : Inherits XmlEventoBase

    Protected Overrides Function GerarXml() As Boolean

        mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosTabela)

        Return GerarRegistro()

    End Function


    Private Function GerarRegistro() As Boolean

        Dim rst As IRecordset = MyApp.db.ExecuteDataSet("SELECT * FROM Empresas " &
            "WHERE Empresa = " & mGuia.CodEmpresaRepresentante, True, Nothing)

        ' With no matching company row nothing is created: no DbEvento and no event, and False
        ' passes straight out of GerarXml.
        If rst.RecordCount = 0 Then Return False

        ' Creates the DbEvento with no code, description or start date. The Id assigned below is
        ' read from it, so this call has to come first.
        mGuia.CriarDbEvento(0, String.Empty, String.Empty, Nothing, 0)

        Dim eSocial1000 As New Welralix.Sped.Esocial.VersaoCompleta.S1000.eSocial

        eSocial1000.evtInfoEmpregador = New S1000.eSocialEvtInfoEmpregador
        eSocial1000.evtInfoEmpregador.Id = mGuia.DbEvento.IdEvento
        eSocial1000.evtInfoEmpregador.ideEvento = New S1000.TIdeCadastro
        eSocial1000.evtInfoEmpregador.ideEvento.tpAmb = IdeEvento.Ambiente
        eSocial1000.evtInfoEmpregador.ideEvento.procEmi = IdeEvento.ProcessoEmissao
        eSocial1000.evtInfoEmpregador.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor
        eSocial1000.evtInfoEmpregador.ideEmpregador = New S1000.TEmpregador
        eSocial1000.evtInfoEmpregador.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
        eSocial1000.evtInfoEmpregador.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo
        eSocial1000.evtInfoEmpregador.infoEmpregador = New S1000.eSocialEvtInfoEmpregadorInfoEmpregador

        Dim inclusao As New S1000.eSocialEvtInfoEmpregadorInfoEmpregadorInclusao
        ' Item holds whichever operation subtype is assigned to it. Only the inclusion form is
        ' built here.
        eSocial1000.evtInfoEmpregador.infoEmpregador.Item = inclusao

        inclusao.idePeriodo = New S1000.TIdePeriodo
        inclusao.idePeriodo.iniValid = Helpers.ConvDtPeriodo(MyApp.EmpregadorSelecionado.DtInicioObrigatoriedadeEsocial)

        inclusao.infoCadastro = New S1000.TInfoEmpregador
        inclusao.infoCadastro.nmRazao = "RemoverEmpregadorDaBaseDeDadosDaProducaoRestrita"
        inclusao.infoCadastro.classTrib = "00"
        inclusao.infoCadastro.natJurid = Edicao.CampoSemEdicao(CStr(rst.FieldVal("NatJuridica")))

        ' Setting each Specified flag to True makes the XML serializer emit the matching value
        ' field. CSByte throws if the column value is outside the signed byte range.
        inclusao.infoCadastro.indCoop = CSByte(rst.FieldVal("TipoCooperativa"))
        inclusao.infoCadastro.indCoopSpecified = True
        inclusao.infoCadastro.indConstr = CSByte(rst.FieldVal("TipoConstrutora"))
        inclusao.infoCadastro.indConstrSpecified = True
        inclusao.infoCadastro.indDesFolha = CSByte(rst.FieldVal("TipoDesoneracao"))
        inclusao.infoCadastro.indOptRegEletron = 1
        inclusao.infoCadastro.indEntEd = "N"
        inclusao.infoCadastro.indEtt = "N"

        inclusao.infoCadastro.contato = New S1000.TInfoEmpregadorContato
        inclusao.infoCadastro.contato.nmCtt = Helpers.ConvStr(rst.FieldVal("Contato"))
        inclusao.infoCadastro.contato.cpfCtt = Helpers.FiltrarNumeros(CStr(rst.FieldVal("CPFContato")))
        ' The fixed phone is filled only when the trimmed Telefone text is non-empty; otherwise
        ' foneFixo stays unset.
        If (Trim(CStr(rst.FieldVal("Telefone"))).Length > 0) Then
            inclusao.infoCadastro.contato.foneFixo = Helpers.Telefone(CStr(rst.FieldVal("DDD")), CStr(rst.FieldVal("Telefone")))
        End If

        inclusao.infoCadastro.infoComplementares = New S1000.TInfoEmpregadorInfoComplementares
        ' A CNPJ employer gets situacaoPJ and any other inscription type gets situacaoPF. In both
        ' cases the indicator is 0 and the other group stays Nothing.
        If (mGuia.Empregador.TipoInscricao = Welralix.Sped.Esocial.TiposInscricao.CNPJ) Then
            inclusao.infoCadastro.infoComplementares.situacaoPJ = New S1000.TInfoEmpregadorInfoComplementaresSituacaoPJ
            inclusao.infoCadastro.infoComplementares.situacaoPJ.indSitPJ = 0
        Else
            inclusao.infoCadastro.infoComplementares.situacaoPF = New S1000.TInfoEmpregadorInfoComplementaresSituacaoPF
            inclusao.infoCadastro.infoComplementares.situacaoPF.indSitPF = 0
        End If

        mGuia.GerenciadorLote.AdicionarEvento(eSocial1000, mGuia.DbEvento)

        Return True

    End Function

End Class
End Namespace
