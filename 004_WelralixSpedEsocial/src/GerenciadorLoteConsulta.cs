/*
 * Queries the processing result of a batch that was sent earlier. It first checks the transmitter
 * certificate, then calls the consultation web service over HTTPS with that certificate as the
 * client credential. It can write the raw XML response to disk and then deserializes it into the
 * return type. A {0} in the file path is filled with the sequential number that
 * ObterNrSequencialProtocoloEnvio derives from the send protocol.
 */
using Welralix.Sped.Esocial.RetornoProcessamentoLote;
using System.ServiceModel;
using System.Xml;
using System.Xml.Linq;
using Welralix.Sped.Esocial.ConsultaLoteEventos;
using Welralix.Sped.Esocial.WsConsultar;

namespace Welralix.Sped.Esocial
{
    public class GerenciadorLoteConsulta
    {
        /// <summary>
        /// The default template only uses {1}, so "consulta" appears only when the configured
        /// template contains {0}; a null configuration falls back to the default address.
        /// </summary>
        private static readonly string UrlServicoConsulta = string.Format(GerenciadorLote.UrlSvcConfig ?? "https://webservices.producaorestrita.esocial.gov.br/servicos/empregador/{1}", "consulta", "consultarloteeventos/WsConsultarLoteEventos.svc");

        public string CaminhoArquivoRetornoProcessamento { get; set; }

        /// <summary>
        /// Returns false only when the transmitter check fails; service and deserialization errors
        /// surface as exceptions.
        /// </summary>
        public bool ConsultarLoteDoServico(string protocoloEnvio, out RetornoProcessamentoLote.eSocial retornoProcessamento)
        {
            retornoProcessamento = null;
            if (!GerenciadorCertificados.ChecarTransmissor())
                return false;

            var endPoint = new EndpointAddress(UrlServicoConsulta);
            var binding = new BasicHttpsBinding();
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            var client = new ServicoConsultarLoteEventosClient(binding, endPoint);
            client.ClientCredentials.ClientCertificate.Certificate = GerenciadorCertificados.Transmissor.Certificate;

            var envio = new ConsultaLoteEventos.eSocial();
            envio.consultaLoteEventos = new eSocialConsultaLoteEventos();
            envio.consultaLoteEventos.protocoloEnvio= protocoloEnvio;

            XDocument xdoc = Xml.SerializeToXDoc(envio);

            // Executa o serviço e obtém o XElement de resposta:
            var elementoRetornoProcessamento = client.ConsultarLoteEventos(xdoc.Root);
            client.Close();

            // Grava o XElement no arquivo:
            if (!string.IsNullOrEmpty(CaminhoArquivoRetornoProcessamento))
            {
                // The response is saved before deserialization, so the raw XML reaches disk even
                // if deserialization then throws.
                if (CaminhoArquivoRetornoProcessamento.Contains("{0}"))
                    elementoRetornoProcessamento.Save(string.Format(CaminhoArquivoRetornoProcessamento, ObterNrSequencialProtocoloEnvio(protocoloEnvio)));
                else
                    elementoRetornoProcessamento.Save(CaminhoArquivoRetornoProcessamento);
            }

            // Deserializa a classe:
            retornoProcessamento = Xml.DeserializeFromXNode<RetornoProcessamentoLote.eSocial>(elementoRetornoProcessamento);

            return true;
        }

        /// <summary>
        /// Keeps the last 19 characters and strips leading zeros: a 25-character protocol ending in
        /// "0000000000000012345" gives "12345"; null or empty input gives an empty string.
        /// </summary>
        public static string ObterNrSequencialProtocoloEnvio(string protocoloEnvio)
        {
            if (string.IsNullOrEmpty(protocoloEnvio))
                return string.Empty;

            if (protocoloEnvio.Length > 19)
                protocoloEnvio = protocoloEnvio.Substring(protocoloEnvio.Length - 19, 19);

            return protocoloEnvio.TrimStart('0');
        }
    }
}
