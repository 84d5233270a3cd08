' Shared, stateless helpers for eSocial event types: they turn an EsocialTipoEvento into a display
' name, a key code, a Portuguese description, a new XML builder object and a file name, and they
' read a totalizer back out of a saved XML file. ObterDescricaoCompleta joins ObterNome and
' ObterDescricao. Every MontarNomeArquivoXml overload ends in the three-string overload, after
' shortening the protocol through GerenciadorLote and naming the event through ObterNome.
' ObterObjetoCriacaoXml picks the full or the simplified layout family. ExtrairTotalizadorDoXml
' uses ObterNomeChave to match the totalizer's tipo attribute.
Imports Welralix
Imports Welralix.Sped.Esocial
Imports System.Xml

''' <summary>
''' The class has only Shared functions and no instance fields, so callers use members as
''' Eventos.Member without creating an instance.
''' </summary>
Friend Class Eventos

#Region "Membros de Instância"

#End Region

#Region "Construtores"

#End Region

#Region "Membros de Compartilhado"
    ''' <summary>
    ''' Builds the user-facing event label from the enum's underlying integer, padded to at least
    ''' four digits: a value of 1210 gives "S-1210", 5 gives "S-0005", and 12345 gives "S-12345"
    ''' without truncation.
    ''' </summary>
    Public Shared Function ObterNome(ByVal tipoEvento As EsocialTipoEvento) As String
        ' A zero type gives an empty name, so ObterDescricaoCompleta then returns text that starts
        ' with " - " and MontarNomeArquivoXml builds a name with two adjacent underscores.
        If tipoEvento = 0 Then Return String.Empty

        ' The removal type is tested before formatting, so it gets a readable label instead of a
        ' numeric code.
        If tipoEvento = EsocialTipoEvento.S1000Remover Then
            tipoEvento = EsocialTipoEvento.InicioTabelas
            Return "Remover empregador eSocial"
        Else
            Return String.Format("S-{0:0000}", CInt(tipoEvento))
        End If
    End Function

    ''' <summary>
    ''' Same padding as ObterNome but with no hyphen and no special cases, so zero gives "S0000" and
    ''' a value of 5001 gives "S5001". ExtrairTotalizadorDoXml compares this form with the tot
    ''' element's tipo attribute.
    ''' </summary>
    Public Shared Function ObterNomeChave(ByVal tipoEvento As EsocialTipoEvento) As String
        Return String.Format("S{0:0000}", CInt(tipoEvento))
    End Function

    ''' <summary>
    ''' Maps each listed type to its fixed Portuguese description. The InicioTabelas,
    ''' InicioPeriodicos and InicioNaoPeriodicos members have Case entries of their own here.
    ''' </summary>
    Public Shared Function ObterDescricao(ByVal tipoEvento As EsocialTipoEvento) As String
        Select Case tipoEvento
            Case EsocialTipoEvento.InicioTabelas : Return "Informações do Empregador/Contribuinte/Órgão Público"
            Case EsocialTipoEvento.S1005 : Return "Tabela de Estabelecimentos, Obras ou Unidades de Órgãos Públicos"
            Case EsocialTipoEvento.S1010 : Return "Tabela de Rubricas"
            Case EsocialTipoEvento.S1020 : Return "Tabela de Lotações Tributárias"
            Case EsocialTipoEvento.S1030 : Return "Tabela de Cargos"
            Case EsocialTipoEvento.S1035 : Return "Tabela de Carreiras Públicas"
            Case EsocialTipoEvento.S1040 : Return "Tabela de Funções/Cargos em Comissão"
            Case EsocialTipoEvento.S1050 : Return "Tabela de Horários/Turnos de Trabalho"
            Case EsocialTipoEvento.S1060 : Return "Tabela de Ambientes de Trabalho"
            Case EsocialTipoEvento.S1070 : Return "Tabela de Processos Administrativos/Judiciais"
            Case EsocialTipoEvento.S1080 : Return "Tabela de Operadores Portuários"
            Case EsocialTipoEvento.InicioPeriodicos : Return "Remuneração de Trabalhador vinculado ao Regime Geral de Previd. Social"
            Case EsocialTipoEvento.S1202 : Return "Remuneração de Servidor vinculado ao Regime Próprio de Previd. Social"
            Case EsocialTipoEvento.S1207 : Return "Benefícios - Entes Públicos"
            Case EsocialTipoEvento.S1210 : Return "Pagamentos de Rendimentos do Trabalho"
            Case EsocialTipoEvento.S1250 : Return "Aquisição de Produção Rural"
            Case EsocialTipoEvento.S1260 : Return "Comercialização da Produção Rural Pessoa Física"
            Case EsocialTipoEvento.S1270 : Return "Contratação de Trabalhadores Avulsos Não Portuários"
            Case EsocialTipoEvento.S1280 : Return "Informações Complementares aos Eventos Periódicos"
            Case EsocialTipoEvento.S1295 : Return "Solicitação de Totalização para Pagamento em Contingência"
            Case EsocialTipoEvento.S1298 : Return "Reabertura dos Eventos Periódicos"
            Case EsocialTipoEvento.S1299 : Return "Fechamento dos Eventos Periódicos"
            Case EsocialTipoEvento.S1300 : Return "Contribuição Sindical Patronal [revogado a partir da v2.5 (rev)]"
            Case EsocialTipoEvento.InicioNaoPeriodicos : Return "Admissão de Trabalhador – Registro Preliminar"
            Case EsocialTipoEvento.S2200 : Return "Cadastramento Inicial do Vínculo e Admissão/Ingresso de Trabalhador"
            Case EsocialTipoEvento.S2205 : Return "Alteração de Dados Cadastrais do Trabalhador"
            Case EsocialTipoEvento.S2206 : Return "Alteração de Contrato de Trabalho/Relação Estatutária"
            Case EsocialTipoEvento.S2210 : Return "Comunicação de Acidente de Trabalho"
            Case EsocialTipoEvento.S2220 : Return "Monitoramento da Saúde do Trabalhador"
            Case EsocialTipoEvento.S2230 : Return "Afastamento Temporário"
            Case EsocialTipoEvento.S2231 : Return "Cessão/Exercício em Outro Órgão"
            Case EsocialTipoEvento.S2240 : Return "Condições Ambientais do Trabalho - Agentes Nocivos"
            Case EsocialTipoEvento.S2241 : Return "Insalubridade, Periculosidade e Aposentadoria Especial"
            Case EsocialTipoEvento.S2250 : Return "Aviso Prévio [revogado a partir da v2.5 (rev)]"
            Case EsocialTipoEvento.S2298 : Return "Reintegração/Outros Provimentos"
            Case EsocialTipoEvento.S2299 : Return "Desligamento"
            Case EsocialTipoEvento.S2300 : Return "Trabalhador Sem Vínculo de Emprego - Início"
            Case EsocialTipoEvento.S2306 : Return "Trabalhador Sem Vínculo de Emprego - Alteração Contratual"
            Case EsocialTipoEvento.S2399 : Return "Trabalhador Sem Vínculo de Emprego - Término"
            Case EsocialTipoEvento.S2400 : Return "Cadastro de Beneficiário - Entes Públicos - Início"
            Case EsocialTipoEvento.S2405 : Return "Cadastro de Beneficiário - Entes Públicos - Alteração"
            Case EsocialTipoEvento.S2410 : Return "Cadastro de Benefício - Entes Públicos - Início"
            Case EsocialTipoEvento.S2416 : Return "Cadastro de Benefício - Entes Públicos - Alteração"
            Case EsocialTipoEvento.S2418 : Return "Reativação de Benefício - Entes Públicos"
            Case EsocialTipoEvento.S2420 : Return "Cadastro de Benefício - Entes Públicos - Término"
            Case EsocialTipoEvento.S3000 : Return "Exclusão de Eventos"
            Case EsocialTipoEvento.S5001 : Return "Informações das Contribuições Sociais por Trabalhador"
            Case EsocialTipoEvento.S5002 : Return "Imposto de Renda Retido na Fonte por Trabalhador"
            Case EsocialTipoEvento.S5003 : Return "Informações do FGTS por Trabalhador"
            Case EsocialTipoEvento.S5011 : Return "Informações das Contribuições Sociais Consolidadas por Contribuinte"
            Case EsocialTipoEvento.S5012 : Return "Informações do IRRF consolidadas por contribuinte"
            Case EsocialTipoEvento.S5013 : Return "Informações do FGTS Consolidadas por Contribuinte"
            Case EsocialTipoEvento.S8299 : Return "Baixa Judicial do Vínculo"
        End Select

        ' Any type with no Case above, such as S1000Remover unless its value equals a listed
        ' member, falls through to an empty description.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Example: a type whose value is 1210 gives "S-1210 - Pagamentos de Rendimentos do Trabalho".
    ''' A type with no description still gets the trailing " - ".
    ''' </summary>
    Public Shared Function ObterDescricaoCompleta(ByVal tipoEvento As EsocialTipoEvento) As String
        Return Eventos.ObterNome(tipoEvento) & " - " & Eventos.ObterDescricao(tipoEvento)
    End Function

    ''' <summary>
    ''' Returns a new builder on every call, or Nothing for types that have no builder in the chosen
    ''' layout, for example S1035 or S1207, so callers must check for Nothing. The two layouts cover
    ''' different sets: only the simplified one handles S2210, S2220 and S2240, and only the full
    ''' one handles S1030, S1050 and S1295.
    ''' </summary>
    Public Shared Function ObterObjetoCriacaoXml(ByVal tipoEvento As EsocialTipoEvento, Optional ByVal versaoSimplificada As Boolean = False) As XmlEventoBase
        ' The simplified branch returns its result directly, so an unsupported simplified type
        ' yields Nothing and never falls back to the full layout.
        If versaoSimplificada Then
            Return ObterObjetoCriacaoXmlVersaoSimplificada(tipoEvento)
        End If

        Select Case tipoEvento
            Case EsocialTipoEvento.InicioTabelas : Return New VersaoCompleta.Xml1000()
            Case EsocialTipoEvento.S1005 : Return New VersaoCompleta.Xml1005()
            Case EsocialTipoEvento.S1010 : Return New VersaoCompleta.Xml1010()
            Case EsocialTipoEvento.S1020 : Return New VersaoCompleta.Xml1020()
            Case EsocialTipoEvento.S1030 : Return New VersaoCompleta.Xml1030()
            Case EsocialTipoEvento.S1050 : Return New VersaoCompleta.Xml1050()
            ' InicioNaoPeriodicos, S2200, S2205, S2206, S2300 and S2306 all share the Xml2FuncCad
            ' builder in this layout.
            Case EsocialTipoEvento.InicioNaoPeriodicos : Return New VersaoCompleta.Xml2FuncCad()
            Case EsocialTipoEvento.S2200 : Return New VersaoCompleta.Xml2FuncCad()
            Case EsocialTipoEvento.S2205 : Return New VersaoCompleta.Xml2FuncCad()
            Case EsocialTipoEvento.S2206 : Return New VersaoCompleta.Xml2FuncCad()
            Case EsocialTipoEvento.S2230 : Return New VersaoCompleta.Xml2230()
            Case EsocialTipoEvento.S2298 : Return New VersaoCompleta.Xml2298()
            Case EsocialTipoEvento.S2299 : Return New VersaoCompleta.Xml2299()
            Case EsocialTipoEvento.S2300 : Return New VersaoCompleta.Xml2FuncCad()
            Case EsocialTipoEvento.S2306 : Return New VersaoCompleta.Xml2FuncCad()
            Case EsocialTipoEvento.S2399 : Return New VersaoCompleta.Xml2399()
            Case EsocialTipoEvento.S3000 : Return New VersaoCompleta.Xml3000()
            Case EsocialTipoEvento.InicioPeriodicos : Return New VersaoCompleta.Xml1200()
            Case EsocialTipoEvento.S1210 : Return New VersaoCompleta.Xml1210()
            Case EsocialTipoEvento.S1280 : Return New VersaoCompleta.Xml1280()
            Case EsocialTipoEvento.S1295 : Return New VersaoCompleta.Xml1295()
            Case EsocialTipoEvento.S1298 : Return New VersaoCompleta.Xml1298()
            Case EsocialTipoEvento.S1299 : Return New VersaoCompleta.Xml1299()
        End Select

        ' Any type without a Case in the full layout ends here.
        Return Nothing
    End Function

    ''' <summary>
    ''' Mirrors the full-layout mapping with VersaoSimplificada classes and is reached only through
    ''' ObterObjetoCriacaoXml with versaoSimplificada set to True.
    ''' </summary>
    Private Shared Function ObterObjetoCriacaoXmlVersaoSimplificada(ByVal tipoEvento As EsocialTipoEvento) As XmlEventoBase
        Select Case tipoEvento
            Case EsocialTipoEvento.InicioTabelas : Return New VersaoSimplificada.Xml1000()
            Case EsocialTipoEvento.S1005 : Return New VersaoSimplificada.Xml1005()
            Case EsocialTipoEvento.S1010 : Return New VersaoSimplificada.Xml1010()
            Case EsocialTipoEvento.S1020 : Return New VersaoSimplificada.Xml1020()
            Case EsocialTipoEvento.InicioNaoPeriodicos : Return New VersaoSimplificada.Xml2FuncCad()
            Case EsocialTipoEvento.S2200 : Return New VersaoSimplificada.Xml2FuncCad()
            Case EsocialTipoEvento.S2205 : Return New VersaoSimplificada.Xml2FuncCad()
            Case EsocialTipoEvento.S2206 : Return New VersaoSimplificada.Xml2FuncCad()
            Case EsocialTipoEvento.S2210 : Return New VersaoSimplificada.Xml2210()
            Case EsocialTipoEvento.S2220 : Return New VersaoSimplificada.Xml2220()
            Case EsocialTipoEvento.S2230 : Return New VersaoSimplificada.Xml2230()
            Case EsocialTipoEvento.S2240 : Return New VersaoSimplificada.Xml2240()
            Case EsocialTipoEvento.S2298 : Return New VersaoSimplificada.Xml2298()
            Case EsocialTipoEvento.S2299 : Return New VersaoSimplificada.Xml2299()
            Case EsocialTipoEvento.S2300 : Return New VersaoSimplificada.Xml2FuncCad()
            Case EsocialTipoEvento.S2306 : Return New VersaoSimplificada.Xml2FuncCad()
            Case EsocialTipoEvento.S2399 : Return New VersaoSimplificada.Xml2399()
            Case EsocialTipoEvento.S3000 : Return New VersaoSimplificada.Xml3000()
            Case EsocialTipoEvento.InicioPeriodicos : Return New VersaoSimplificada.Xml1200()
            Case EsocialTipoEvento.S1210 : Return New VersaoSimplificada.Xml1210()
            Case EsocialTipoEvento.S1280 : Return New VersaoSimplificada.Xml1280()
            Case EsocialTipoEvento.S1298 : Return New VersaoSimplificada.Xml1298()
            Case EsocialTipoEvento.S1299 : Return New VersaoSimplificada.Xml1299()
        End Select

        ' Any type without a simplified builder ends here.
        Return Nothing
    End Function

    ''' <summary>
    ''' The stage part of the name is the enum's ToString text, which is the member name for defined
    ''' values and the number for undefined ones.
    ''' </summary>
    Public Shared Function MontarNomeArquivoXml(ByVal protocoloEnvio As String, ByVal tipoEvento As EsocialTipoEvento, ByVal etapa As EtapaComunicacao) As String
        Dim nrProtocoloEnvioResumido As String = Welralix.Sped.Esocial.GerenciadorLote.ObterNrProtocoloEnvioResumido(protocoloEnvio)
        Return MontarNomeArquivoXml(nrProtocoloEnvioResumido, ObterNome(tipoEvento), etapa.ToString())
    End Function

    ''' <summary>
    ''' Same as the overload above, but the caller supplies the stage text directly instead of an
    ''' EtapaComunicacao value.
    ''' </summary>
    Public Shared Function MontarNomeArquivoXml(ByVal protocoloEnvio As String, ByVal tipoEvento As EsocialTipoEvento, ByVal nomeEtapa As String) As String
        Dim nrProtocoloEnvioResumido As String = Welralix.Sped.Esocial.GerenciadorLote.ObterNrProtocoloEnvioResumido(protocoloEnvio)
        Return MontarNomeArquivoXml(nrProtocoloEnvioResumido, ObterNome(tipoEvento), nomeEtapa)
    End Function

    ''' <summary>
    ''' Joins the three parts with underscores and adds ".xml", for example "123", "S-1210" and
    ''' "Retorno" give "123_S-1210_Retorno.xml". The parts are used as they are, so the spaces in
    ''' the removal label end up in the file name.
    ''' </summary>
    Public Shared Function MontarNomeArquivoXml(ByVal protocoloEnvioResumido As String, ByVal nomeEvento As String, ByVal nomeEtapa As String) As String
        Return String.Format("{0}_{1}_{2}.xml", protocoloEnvioResumido, nomeEvento, nomeEtapa)
    End Function

    ''' <summary>
    ''' Reads a stored XML file, finds the evento element with the given Id, then its tot child for
    ''' the requested totalizer type, and deserializes that tot's first child into T. It returns
    ''' False as soon as a step finds nothing. On the returns before the deserialization, evtTot is
    ''' left exactly as the caller passed it.
    ''' </summary>
    Public Shared Function ExtrairTotalizadorDoXml(Of T)(ByVal caminhoXml As String, ByVal idEvento As String, ByVal tipoEventoTot As EsocialTipoEvento, ByRef evtTot As T) As Boolean
        Dim xDoc As XmlDocument, xMgr As XmlNamespaceManager, xEvento As XmlNode, xTot As XmlNode, xConteudo As XmlNode

        ' A missing file gives False instead of an exception. A file that exists but is not
        ' well-formed XML still throws from Load.
        If Not System.IO.File.Exists(caminhoXml) Then Return False

        xDoc = New XmlDocument()
        xDoc.Load(caminhoXml)

        xMgr = New XmlNamespaceManager(xDoc.NameTable)
        ' Binds prefix "r" to the root element's namespace, because an XPath 1.0 name without a
        ' prefix matches only elements in no namespace and so would not find elements in a default
        ' namespace.
        xMgr.AddNamespace("r", xDoc.DocumentElement.NamespaceURI)

        ' "//" searches the whole document, and SelectSingleNode keeps only the first evento whose
        ' Id matches.
        xEvento = xDoc.SelectSingleNode(String.Format("//r:evento[@Id='{0}']", idEvento), xMgr)
        If xEvento Is Nothing Then Return False

        ' The search is relative to the found event, so a tot belonging to another event is never
        ' picked. The tipo value comes from ObterNomeChave, for example "S5001".
        xTot = xEvento.SelectSingleNode(String.Format("./r:tot[@tipo='{0}']", ObterNomeChave(tipoEventoTot)), xMgr)
        If xTot Is Nothing Then Return False

        ' Only the first child node of tot is deserialized, so that node must be the totalizer's
        ' root element. Any sibling nodes after it are ignored.
        xConteudo = xTot.FirstChild
        If xConteudo Is Nothing Then Return False

        ' The deserialized result is assigned to evtTot before the Nothing check, so on this path
        ' the caller's variable is overwritten even when the method returns False.
        evtTot = Welralix.Sped.Xml.DeserializeFromXmlNode(Of T)(xConteudo)
        If evtTot Is Nothing Then Return False

        Return True
    End Function
#End Region

#Region "Membros Privados"
#End Region

#Region "Subclasse"

#End Region

End Class
