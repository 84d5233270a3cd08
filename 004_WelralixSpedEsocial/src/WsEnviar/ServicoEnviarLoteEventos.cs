/*
 * Sends event batches over WCF, taking the batch as an XElement and returning the service's reply
 * as an XElement.
 */
namespace Welralix.Sped.Esocial.WsEnviar
{
    using System.ServiceModel;
    using System.ServiceModel.Channels;
    using System.Xml.Linq;

    /// <summary>Contract of the eSocial batch reception service (WsEnviarLoteEventos.svc).</summary>
    [ServiceContract(Namespace = "http://www.esocial.gov.br/servicos/empregador/lote/eventos/envio/v1_1_0")]
    public interface ServicoEnviarLoteEventos
    {
        /// <summary>
        /// The Action string is sent as the SOAP action. The body wraps the batch in
        /// EnviarLoteEventos and loteEventos elements, named after the method and the parameter.
        /// </summary>
        [OperationContract(Action = "http://www.esocial.gov.br/servicos/empregador/lote/eventos/envio/v1_1_0/ServicoEnviarLoteEventos/EnviarLoteEventos", ReplyAction = "*")]
        [XmlSerializerFormat(SupportFaults = true)]
        XElement EnviarLoteEventos(XElement loteEventos);
    }

    public class ServicoEnviarLoteEventosClient : ClientBase<ServicoEnviarLoteEventos>, ServicoEnviarLoteEventos
    {
        public ServicoEnviarLoteEventosClient() { }

        public ServicoEnviarLoteEventosClient(Binding binding, EndpointAddress remoteAddress) : base(binding, remoteAddress) { }

        /// <summary>
        /// Forwards straight to the channel with no checks, so WCF and communication errors reach
        /// the caller.
        /// </summary>
        public XElement EnviarLoteEventos(XElement loteEventos) => Channel.EnviarLoteEventos(loteEventos);
    }
}
