' Builds the employer-information event for one selected company and queues it for batch sending.
' GerarXml rejects an empty filter, creates a batch manager for table events and passes only the
' first filter item to GerarRegistro. GerarRegistro reads that company's row, registers a database
' event whose IdEvento becomes the event Id, and fills the environment and employer identification
' blocks. The item's operation type chooses the payload: inclusion and alteration fill the same
' registration data from the row, while exclusion carries only the validity start. The finished
' event is then added to the batch manager together with its database event.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoCompleta

Namespace VersaoCompleta
Friend Class Xml1000
    Inherits XmlEventoBase

    #Region "GerarXml"
    ''' <summary>
    ''' Returns False and sets the message when the filter is empty; otherwise only Filtro(0) is
    ''' processed, so any further items are ignored.
    ''' </summary>
    Protected Overrides Function GerarXml() As Boolean
        If (mGuia.Filtro.Count = 0) Then
            mGuia.MsgRotinaCriacaoXml = "Nenhuma empresa para enviar."
            Return False
        End If

        ' Has to run before GerarRegistro, which adds the finished event to mGuia.GerenciadorLote.
        mGuia.CriarGerenciadorLote(GrupoEnvio.EventosTabela)
        Return GerarRegistro(mGuia.Filtro(0))
    End Function
    Private Function GerarRegistro(item As ItemFiltro) As Boolean
        Dim ev As S1000.eSocial

        ' IdRegistroWelralix is the Empresas key of the selected company.
        Dim s As String = "SELECT * FROM Empresas WHERE Empresa = " & item.IdRegistroWelralix
        Dim rst As IRecordset = MyApp.db.ExecuteDataSet(s, True, Nothing)
        ' A missing company row returns False without setting a message, and no database event is
        ' created.
        If rst.RecordCount = 0 Then Return False

        ' The description shows the company key padded to three digits, so key 7 appears as "007".
        ' This call has to come before the Id assignment below, which reads mGuia.DbEvento.
        mGuia.CriarDbEvento(CInt(rst.FieldVal("Empresa")), TabHelper.DescRegistro("Empresa", String.Format("{0:000}", rst.FieldVal("Empresa")), CStr(rst.FieldVal("Nome")), item, Nothing), item.TabIniValid, Nothing, 0)

        ev = New S1000.eSocial()
        ev.evtInfoEmpregador = New S1000.eSocialEvtInfoEmpregador()
        ev.evtInfoEmpregador.Id = mGuia.DbEvento.IdEvento

        ev.evtInfoEmpregador.ideEvento = New S1000.TIdeCadastro()
        ev.evtInfoEmpregador.ideEvento.tpAmb = IdeEvento.Ambiente
        ev.evtInfoEmpregador.ideEvento.procEmi = IdeEvento.ProcessoEmissao
        ev.evtInfoEmpregador.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor

        ev.evtInfoEmpregador.ideEmpregador = New S1000.TEmpregador()
        ev.evtInfoEmpregador.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
        ev.evtInfoEmpregador.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

        ev.evtInfoEmpregador.infoEmpregador = New S1000.eSocialEvtInfoEmpregadorInfoEmpregador()

        ' The three operation types are tested in turn; if none matches, infoEmpregador is left
        ' without an Item and the event is still added.
        If (item.TipoOperacao = XmlTipoOperacaoEvento.Inclusão) Then
            Dim inclusao As S1000.eSocialEvtInfoEmpregadorInfoEmpregadorInclusao

            inclusao = New S1000.eSocialEvtInfoEmpregadorInfoEmpregadorInclusao()
            ev.evtInfoEmpregador.infoEmpregador.Item = inclusao

            inclusao.idePeriodo = New S1000.TIdePeriodo()
            inclusao.idePeriodo.iniValid = item.TabIniValid

            inclusao.infoCadastro = New S1000.TInfoEmpregador()
            inclusao.infoCadastro.nmRazao = ConvStr(rst.FieldVal("Nome"))
            inclusao.infoCadastro.classTrib = ConvStr(rst.FieldVal("ClassificacaoTrib"))
            ' Nature, cooperative and construction indicators are filled only for CNPJ employers.
            ' Their Specified flags are set so XmlSerializer writes the values, while indDesFolha
            ' just below is filled for every inscription type.
            If (mGuia.Empregador.TipoInscricao = TiposInscricao.CNPJ) Then
                inclusao.infoCadastro.natJurid = CampoSemEdicao(CStr(rst.FieldVal("NatJuridica")))
                inclusao.infoCadastro.indCoop = CSByte(rst.FieldVal("TipoCooperativa"))
                inclusao.infoCadastro.indCoopSpecified = True
                inclusao.infoCadastro.indConstr = CSByte(rst.FieldVal("TipoConstrutora"))
                inclusao.infoCadastro.indConstrSpecified = True
            End If
            inclusao.infoCadastro.indDesFolha = CSByte(rst.FieldVal("TipoDesoneracao"))

            ' Val takes the leading numeric part of the text, so "07" becomes 7 and qualifies. For
            ' classifications 7, 8 or 21, indOpcCP is written only when TribProdutorRural is
            ' positive; a zero leaves indOpcCPSpecified False and the element is omitted.
            Dim cl As Double = Val(rst.FieldVal("ClassificacaoTrib"))
            If (cl = 7 OrElse cl = 8 OrElse cl = 21) Then
                If (CInt(rst.FieldVal("TribProdutorRural")) > 0) Then
                    inclusao.infoCadastro.indOpcCP = CSByte(rst.FieldVal("TribProdutorRural"))
                    inclusao.infoCadastro.indOpcCPSpecified = True
                End If
            End If

            inclusao.infoCadastro.indOptRegEletron = CSByte(rst.FieldVal("TipoRegEletronico"))
            If (mGuia.Empregador.TipoInscricao = TiposInscricao.CNPJ) Then
                inclusao.infoCadastro.indEntEd = ConvBool(CBool(rst.FieldVal("EntidadeEducativa")))
            End If
            inclusao.infoCadastro.indEtt = ConvBool(CBool(rst.FieldVal("EmpresaDeTrabTemp")))
            ' The registration number is filled only when the temporary-work flag is true,
            ' matching the indEtt value set just above.
            If (CBool(rst.FieldVal("EmpresaDeTrabTemp"))) Then
                inclusao.infoCadastro.nrRegEtt = CStr(rst.FieldVal("NrRegEmpresaDeTrabTemp"))
            End If
            ' This compares the stored text with "80" exactly, unlike the numeric Val test above,
            ' so "080" would not match. The exemption block is read from the row only in that
            ' case.
            If (inclusao.infoCadastro.classTrib = "80") Then
                inclusao.infoCadastro.dadosIsencao = New S1000.TInfoEmpregadorDadosIsencao()
                inclusao.infoCadastro.dadosIsencao.ideMinLei = CStr(rst.FieldVal("IsencaoMinisterioLei"))
                inclusao.infoCadastro.dadosIsencao.nrCertif = CStr(rst.FieldVal("IsencaoNrCertif"))
                inclusao.infoCadastro.dadosIsencao.dtEmisCertif = CDate(rst.FieldVal("IsencaoDtEmissaoCertif"))
                inclusao.infoCadastro.dadosIsencao.dtVencCertif = CDate(rst.FieldVal("IsencaoDtVencimentoCertif"))
            End If
            ' The contact block is built only when Contato has text. The CPF passes through
            ' FiltrarNumeros, and the fixed phone is set only when the trimmed Telefone is not
            ' empty.
            If (Not String.IsNullOrEmpty(CStr(rst.FieldVal("Contato")))) Then
                inclusao.infoCadastro.contato = New S1000.TInfoEmpregadorContato()
                inclusao.infoCadastro.contato.nmCtt = ConvStr(rst.FieldVal("Contato"))
                inclusao.infoCadastro.contato.cpfCtt = FiltrarNumeros(CStr(rst.FieldVal("CPFContato")))
                If (Trim(CStr(rst.FieldVal("Telefone"))).Length > 0) Then
                    inclusao.infoCadastro.contato.foneFixo = Telefone(CStr(rst.FieldVal("DDD")), CStr(rst.FieldVal("Telefone")))
                End If
                inclusao.infoCadastro.contato.email = ConvStr(rst.FieldVal("Email"))
            End If

            ' Always exactly one software-house entry, filled from fixed literal values rather
            ' than from the company row.
            inclusao.infoCadastro.softwareHouse = New List(Of S1000.TInfoEmpregadorSoftwareHouse)()

            Dim sh As S1000.TInfoEmpregadorSoftwareHouse
            sh = New S1000.TInfoEmpregadorSoftwareHouse()
            sh.cnpjSoftHouse = "11222333000181"
            sh.nmRazao = "Softhouse Exemplo"
            sh.nmCont = "João Exemplo"
            sh.telefone = Telefone("11", "40000000")
            sh.email = "suporte@softhouse.example"
            inclusao.infoCadastro.softwareHouse.Add(sh)
        Else
            ' This branch repeats the inclusion block field for field, including the fixed
            ' software-house entry, so a change to one branch should be made in the other.
            If (item.TipoOperacao = XmlTipoOperacaoEvento.Alteração) Then
                Dim info2 As S1000.eSocialEvtInfoEmpregadorInfoEmpregadorAlteracao
                info2 = New S1000.eSocialEvtInfoEmpregadorInfoEmpregadorAlteracao()
                ev.evtInfoEmpregador.infoEmpregador.Item = info2

                info2.idePeriodo = New S1000.TIdePeriodo()
                info2.idePeriodo.iniValid = item.TabIniValid

                info2.infoCadastro = New S1000.TInfoEmpregador()
                info2.infoCadastro.nmRazao = ConvStr(rst.FieldVal("Nome"))
                info2.infoCadastro.classTrib = ConvStr(rst.FieldVal("ClassificacaoTrib"))
                If (mGuia.Empregador.TipoInscricao = TiposInscricao.CNPJ) Then
                    info2.infoCadastro.natJurid = CampoSemEdicao(CStr(rst.FieldVal("NatJuridica")))
                    info2.infoCadastro.indCoop = CSByte(rst.FieldVal("TipoCooperativa"))
                    info2.infoCadastro.indCoopSpecified = True
                    info2.infoCadastro.indConstr = CSByte(rst.FieldVal("TipoConstrutora"))
                    info2.infoCadastro.indConstrSpecified = True
                End If
                info2.infoCadastro.indDesFolha = CSByte(rst.FieldVal("TipoDesoneracao"))

                Dim cl As Double = Val(rst.FieldVal("ClassificacaoTrib"))
                If (cl = 7 OrElse cl = 8 OrElse cl = 21) Then
                    If (CInt(rst.FieldVal("TribProdutorRural")) > 0) Then
                        info2.infoCadastro.indOpcCP = CSByte(rst.FieldVal("TribProdutorRural"))
                        info2.infoCadastro.indOpcCPSpecified = True
                    End If
                End If

                info2.infoCadastro.indOptRegEletron = CSByte(rst.FieldVal("TipoRegEletronico"))
                If (mGuia.Empregador.TipoInscricao = TiposInscricao.CNPJ) Then
                    info2.infoCadastro.indEntEd = ConvBool(CBool(rst.FieldVal("EntidadeEducativa")))
                End If
                info2.infoCadastro.indEtt = ConvBool(CBool(rst.FieldVal("EmpresaDeTrabTemp")))
                If (CBool(rst.FieldVal("EmpresaDeTrabTemp"))) Then
                    info2.infoCadastro.nrRegEtt = CStr(rst.FieldVal("NrRegEmpresaDeTrabTemp"))
                End If
                If (info2.infoCadastro.classTrib = "80") Then
                    info2.infoCadastro.dadosIsencao = New S1000.TInfoEmpregadorDadosIsencao()
                    info2.infoCadastro.dadosIsencao.ideMinLei = CStr(rst.FieldVal("IsencaoMinisterioLei"))
                    info2.infoCadastro.dadosIsencao.nrCertif = CStr(rst.FieldVal("IsencaoNrCertif"))
                    info2.infoCadastro.dadosIsencao.dtEmisCertif = CDate(rst.FieldVal("IsencaoDtEmissaoCertif"))
                    info2.infoCadastro.dadosIsencao.dtVencCertif = CDate(rst.FieldVal("IsencaoDtVencimentoCertif"))
                End If
                If (Not String.IsNullOrEmpty(CStr(rst.FieldVal("Contato")))) Then
                    info2.infoCadastro.contato = New S1000.TInfoEmpregadorContato()
                    info2.infoCadastro.contato.nmCtt = ConvStr(rst.FieldVal("Contato"))
                    info2.infoCadastro.contato.cpfCtt = FiltrarNumeros(CStr(rst.FieldVal("CPFContato")))
                    If (Trim(CStr(rst.FieldVal("Telefone"))).Length > 0) Then
                        info2.infoCadastro.contato.foneFixo = Telefone(CStr(rst.FieldVal("DDD")), CStr(rst.FieldVal("Telefone")))
                    End If
                    info2.infoCadastro.contato.email = ConvStr(rst.FieldVal("Email"))
                End If

                info2.infoCadastro.softwareHouse = New List(Of S1000.TInfoEmpregadorSoftwareHouse)()

                Dim sh As S1000.TInfoEmpregadorSoftwareHouse
                sh = New S1000.TInfoEmpregadorSoftwareHouse()
                sh.cnpjSoftHouse = "11222333000181"
                sh.nmRazao = "Softhouse Exemplo"
                sh.nmCont = "João Exemplo"
                sh.telefone = Telefone("11", "40000000")
                sh.email = "suporte@softhouse.example"
                info2.infoCadastro.softwareHouse.Add(sh)
            Else
                ' An exclusion sends only the validity start; no registration data is read from
                ' the row.
                If (item.TipoOperacao = XmlTipoOperacaoEvento.Exclusão) Then
                    Dim info3 As S1000.eSocialEvtInfoEmpregadorInfoEmpregadorExclusao
                    info3 = New S1000.eSocialEvtInfoEmpregadorInfoEmpregadorExclusao()
                    ev.evtInfoEmpregador.infoEmpregador.Item = info3

                    info3.idePeriodo = New S1000.TIdePeriodo()
                    info3.idePeriodo.iniValid = item.TabIniValid
                End If
            End If
        End If

        ' The event is queued with its database event, and the method returns True whichever
        ' branch was taken.
        mGuia.GerenciadorLote.AdicionarEvento(ev, mGuia.DbEvento)
        Return True
    End Function
    #End Region
End Class
End Namespace
