/*
 * Queries batch processing over WCF: the caller passes the query as an XElement and gets the
 * service's reply back as one.
 */
namespace Welralix.Sped.Esocial.WsConsultar
{
    using System.ServiceModel;
    using System.ServiceModel.Channels;
    using System.Xml.Linq;

    /// <summary>Contract of the eSocial batch query service (WsConsultarLoteEventos.svc).</summary>
    [ServiceContract(Namespace = "http://www.esocial.gov.br/servicos/empregador/lote/eventos/envio/consulta/retornoProcessamento/v1_1_0")]
    public interface ServicoConsultarLoteEventos
    {
        /// <summary>
        /// The request body wraps the element in a ConsultarLoteEventos element with a consulta
        /// child. Both names come from the method and parameter names, so renaming either changes
        /// the wire format.
        /// </summary>
        [OperationContract(Action = "http://www.esocial.gov.br/servicos/empregador/lote/eventos/envio/consulta/retornoProcessamento/v1_1_0/ServicoConsultarLoteEventos/ConsultarLoteEventos", ReplyAction = "*")]
        [XmlSerializerFormat(SupportFaults = true)]
        XElement ConsultarLoteEventos(XElement consulta);
    }

    public class ServicoConsultarLoteEventosClient : ClientBase<ServicoConsultarLoteEventos>, ServicoConsultarLoteEventos
    {
        /// <summary>
        /// Takes the endpoint from the application configuration.
        /// </summary>
        public ServicoConsultarLoteEventosClient() { }

        public ServicoConsultarLoteEventosClient(Binding binding, EndpointAddress remoteAddress) : base(binding, remoteAddress) { }

        public XElement ConsultarLoteEventos(XElement consulta) => Channel.ConsultarLoteEventos(consulta);
    }
}
