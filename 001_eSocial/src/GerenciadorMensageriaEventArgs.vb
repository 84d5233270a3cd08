Imports Welralix.Sped.Esocial


''' <summary>
''' Progress data for one submission step. The counters pair as position and total, e.g.
''' EventoNumero of EventosTotal and ConsultaTentativaNumero of ConsultaTentativasTotal.
''' </summary>
Friend Class GerenciadorMensageriaEventArgs
    Inherits EventArgs

    Public Property Etapa As EtapasProcessoMensageria
    Public Property EventoNumero As Integer
    Public Property EventosTotal As Integer
    Public Property TipoEvento As EsocialTipoEvento
    Public Property NomeEvento As String
    Public Property MsgRotinaCriacaoXml As String
    Public Property LoteNumero As Integer
    Public Property Lote As LoteEventos


    ''' <summary>
    ''' The args object is shared by reference, so a value a handler sets here stays visible to the
    ''' code that raised the event.
    ''' </summary>
    Public Property Cancelar As Boolean

    'Arquivo de envio
    Public Property CaminhoXmlEnvio As String

    'Arquivo de retorno de envio - consultar caminho xml
    Public Property CaminhoXmlRetornoEnvio As String

    'Tentativa de consulta atual - Retono de envio
    Public Property ConsultaTentativaNumero As Integer

    'Quantidade de tentativas - Consulta de retorno de envio
    Public Property ConsultaTentativasTotal As Integer

    'Estimativa de tempo para processamento do lote - Consulta de retorno de envio
    Public Property ConsultaTempoEstimadoConclusaoEmSegundos As Integer

    'Total de eventos que compões o lote - Retono de processamento
    Public Property ProcessamentoTotalEventos As Integer

    'Total de eventos sucesso ou pendentes - Retono de processamento
    Public Property ProcessamentoTotalEventosSucesso As Integer

    'Caminho do arquivo de retorno de processamento dos eventos
    Public Property CaminhoXmlRetornoProcessamento As String


End Class
