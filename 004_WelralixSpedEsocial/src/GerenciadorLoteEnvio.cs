/*
 * Assembles a batch of signed events and sends it to the batch-submission web service. A batch is
 * either created empty from group, employer and transmitter data, or loaded from a previously
 * saved XML file. AdicionarEvento fills the next free slot, and SalvarArquivo writes the batch to
 * disk. EnviarLoteAoServico serializes the batch, posts it with the transmitter certificate and
 * extracts the send protocol that the consultation step needs later.
 */
using System.IO;
using System.ServiceModel;
using System.Xml;
using System.Xml.Linq;
using Welralix.Sped.Esocial.EnvioLoteEventos;
using Welralix.Sped.Esocial.RetornoEnvioLoteEventos;
using Welralix.Sped.Esocial.WsEnviar;

namespace Welralix.Sped.Esocial
{
    public class GerenciadorLoteEnvio
    {
        /// <summary>
        /// As with the consultation address, the default template ignores {0}, so "envio" is
        /// inserted only when the configured template references it.
        /// </summary>
        private static readonly string UrlServicoEnvio = string.Format(GerenciadorLote.UrlSvcConfig ?? "https://webservices.producaorestrita.esocial.gov.br/servicos/empregador/{1}", "envio", "enviarloteeventos/WsEnviarLoteEventos.svc");

        private EnvioLoteEventos.eSocial _envio = null;
        /// <summary>
        /// Index of the next slot to fill, which is also the number of events added so far.
        /// </summary>
        private int _eventoCount = 0;

        public GerenciadorLoteEnvio(GrupoEnvio grupo, IdeEmpregador ideEmpregador, IdePessoa ideTransmissor)
        {
            _envio = new EnvioLoteEventos.eSocial();
            _envio.envioLoteEventos = new eSocialEnvioLoteEventos();
            _envio.envioLoteEventos.grupo = (int)grupo;

            // Empregador (a autenticação da chamada de serviço deve ter sido emitida para esse CNPJ raiz ou CPF):
            _envio.envioLoteEventos.ideEmpregador = new TIdeEmpregador();
            _envio.envioLoteEventos.ideEmpregador.tpInsc = (sbyte)ideEmpregador.TipoInscricao;
            _envio.envioLoteEventos.ideEmpregador.nrInsc = ideEmpregador.NrInscricaoArquivo;

            // Transmissor (pode ser o próprio empregador ou um prestador de serviço):
            _envio.envioLoteEventos.ideTransmissor = new TIdeTransmissor();
            _envio.envioLoteEventos.ideTransmissor.tpInsc = (sbyte)ideTransmissor.TipoInscricao;
            _envio.envioLoteEventos.ideTransmissor.nrInsc = ideTransmissor.NrInscricao;

            _envio.envioLoteEventos.eventos = new eSocialEnvioLoteEventosEventos();
            // The array is fixed at EventoCountMax (50) slots; unused slots stay null.
            _envio.envioLoteEventos.eventos.evento = new TArquivoEsocial[LoteEventos.EventoCountMax];
        }

        public GerenciadorLoteEnvio(string caminhoArquivoLote)
        {
            XElement xelem = XElement.Load(caminhoArquivoLote);
            _envio = Xml.DeserializeFromXNode<EnvioLoteEventos.eSocial>(xelem);
            // After loading, the counter equals the array length, so every slot in the loaded
            // array counts as used.
            _eventoCount = _envio?.envioLoteEventos?.eventos?.evento?.Length ?? 0;
        }

        public void AdicionarEvento(string idEvento, object evento)
        {
            // Needs a free slot: once _eventoCount reaches the array length, this indexing throws
            // IndexOutOfRangeException.
            _envio.envioLoteEventos.eventos.evento[_eventoCount] = new TArquivoEsocial();
            _envio.envioLoteEventos.eventos.evento[_eventoCount].Id = idEvento;

            // Each event is signed with the employer certificate, while the service call uses the
            // transmitter certificate; the signed root element becomes the slot's content.
            XmlDocument xdoc = Xml.SerializeToXmlDocAndSign(evento, GerenciadorCertificados.Empregador.Certificate);
            _envio.envioLoteEventos.eventos.evento[_eventoCount].Any = xdoc.DocumentElement;

            _eventoCount++;
        }

        public void SalvarArquivo(string caminhoArquivoLote)
        {
            // Deleting first ensures an older batch at the same path is replaced rather than kept.
            if (File.Exists(caminhoArquivoLote))
                File.Delete(caminhoArquivoLote);

            XDocument xdoc = Xml.SerializeToXDoc(_envio);
            Xml.SaveXDocToFile(xdoc, caminhoArquivoLote, false);
        }

        public bool EnviarLoteAoServico(out RetornoEnvioLoteEventos.eSocial retornoEnvio, out string protocoloEnvio)
        {
            retornoEnvio = null;
            protocoloEnvio = string.Empty;
            if (!GerenciadorCertificados.ChecarTransmissor())
                return false;

            var endPoint = new EndpointAddress(UrlServicoEnvio);
            var binding = new BasicHttpsBinding();
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.Certificate;

            var client = new ServicoEnviarLoteEventosClient(binding, endPoint);
            client.ClientCredentials.ClientCertificate.Certificate = GerenciadorCertificados.Transmissor.Certificate;

            XDocument xdoc = Xml.SerializeToXDoc(_envio);

            // Executa o serviço e obtém o XElement do retorno:
            var elementoRetornoEnvio = client.EnviarLoteEventos(xdoc.Root);
            client.Close();

            // Deserializa a classe:
            retornoEnvio = Xml.DeserializeFromXNode<RetornoEnvioLoteEventos.eSocial>(elementoRetornoEnvio);
            // Without reception data the method still returns true, but with an empty protocol, so
            // callers must check protocoloEnvio before querying the result.
            if (retornoEnvio.retornoEnvioLoteEventos.dadosRecepcaoLote != null)
                protocoloEnvio = retornoEnvio.retornoEnvioLoteEventos.dadosRecepcaoLote.protocoloEnvio;
            else
                protocoloEnvio = string.Empty;

            return true;
        }
    }
}
