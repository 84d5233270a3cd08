using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using Welralix.Sped;
using Xunit;

namespace Welralix.Tests
{
    [XmlType(AnonymousType = true, Namespace = EsocialWsTests.NsRemun), XmlRoot("eSocial", Namespace = EsocialWsTests.NsRemun)]
    public class EventoRemun { public EvtRemun evtRemun; }

    [XmlType(Namespace = EsocialWsTests.NsRemun)]
    public class EvtRemun
    {
        [XmlAttribute] public string Id;
        public string perApur, matricula, codCateg, codLotacao;
        [XmlElement] public decimal[] vrRubr;
    }

    [Collection("EsocialWs")]
    public class EsocialWsTests
    {
        public const string NsRemun = "http://www.esocial.gov.br/schema/evt/evtRemun/v_S_01_03_00";
        const string Cnpj = "12345678000195", Svc = "http://www.esocial.gov.br/servicos/empregador/lote/eventos/envio/", Esquema = "http://www.esocial.gov.br/schema/lote/eventos/envio/";
        static readonly XNamespace S = "http://schemas.xmlsoap.org/soap/envelope/", SvcEnvio = Svc + "v1_1_0", SvcConsulta = Svc + "consulta/retornoProcessamento/v1_1_0",
            Lote = Esquema + "v1_1_1", Consulta = Esquema + "consulta/retornoProcessamento/v1_0_0";

        static IEnumerable<XElement> D(XElement e, string nome) => e.Descendants().Where(x => x.Name.LocalName == nome);

        // Posts one SOAP 1.1 call presenting the transmitter's certificate; returns the eSocial element of the result.
        static XElement Soap(string url, XNamespace svc, string servico, string operacao, XElement parametro)
        {
            var req = (HttpWebRequest)WebRequest.Create(url);
            req.Method = "POST";
            req.ContentType = "text/xml; charset=utf-8";
            req.Headers["SOAPAction"] = $"\"{svc.NamespaceName}/{servico}/{operacao}\"";
            req.ClientCertificates.Add(GerenciadorCertificados.Transmissor.Certificate);
            var corpo = Encoding.UTF8.GetBytes(new XElement(S + "Envelope", new XElement(S + "Body", new XElement(svc + operacao, parametro))).ToString(SaveOptions.DisableFormatting));
            using (var s = req.GetRequestStream()) s.Write(corpo, 0, corpo.Length);
            using (var resp = req.GetResponse())
                return XDocument.Load(resp.GetResponseStream()).Root.Element(S + "Body").Element(svc + operacao + "Response").Element(svc + operacao + "Result").Elements().Single();
        }

        // Makes and installs the test certificates, takes the employer's as employer and transmitter,
        // and starts the stand-in on the port given (0: any free one).
        internal static EsocialWs.Servidor IniciarServidor(int porta)
        {
            string dir = Path.Combine(Environment.GetEnvironmentVariable("HOME"), ".esocialws");
            using (var p = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo("bash", Path.Combine(Path.GetDirectoryName(typeof(EsocialWsTests).Assembly.Location), "make-certs.sh")) { UseShellExecute = false }))
            {
                p.WaitForExit();
                Assert.Equal(0, p.ExitCode);
            }
            string thumbprint = new X509Certificate2(Path.Combine(dir, "empregador.crt")).Thumbprint;
            GerenciadorCertificados.IniciarPorThumbprints(thumbprint, thumbprint);
            Assert.Equal(TipoPessoa.Juridica, GerenciadorCertificados.Empregador.TipoPessoa);
            Assert.Equal(Cnpj, GerenciadorCertificados.Empregador.NrInscricao);

            var servidor = new EsocialWs.Servidor(porta, new X509Certificate2(Path.Combine(dir, "servidor.pfx"), "esocial"));
            new Thread(servidor.Executar) { IsBackground = true }.Start();
            return servidor;
        }

        [Fact]
        public void LoteDaReciboAoEventoAssinadoEOcorrenciasAoAlterado()
        {
            var servidor = IniciarServidor(0);
            string url = $"https://localhost:{servidor.Porta}/servicos/empregador/";

            var eventos = new[] { "ID1123456780000002024020110000000001", "ID1123456780000002024020110000000002" }.Select(id =>
                Xml.SerializeToXmlDocAndSign(new EventoRemun { evtRemun = new EvtRemun { Id = id, perApur = "2024-01", matricula = "12", codCateg = "101", codLotacao = "D1", vrRubr = new[] { 1000.50m, 200m } } },
                    GerenciadorCertificados.Empregador.Certificate)).ToList();
            eventos[1].GetElementsByTagName("vrRubr")[0].InnerText = "9000.50";

            var lote = new XElement(Lote + "eSocial", new XElement(Lote + "envioLoteEventos", new XAttribute("grupo", 3),
                new XElement(Lote + "ideEmpregador", new XElement(Lote + "tpInsc", 1), new XElement(Lote + "nrInsc", Cnpj.Substring(0, 8))),
                new XElement(Lote + "ideTransmissor", new XElement(Lote + "tpInsc", 1), new XElement(Lote + "nrInsc", GerenciadorCertificados.Transmissor.NrInscricao)),
                new XElement(Lote + "eventos", eventos.Select(e => new XElement(Lote + "evento", new XAttribute("Id", e.DocumentElement.FirstChild.Attributes["Id"].Value), Xml.XmlDocToXDoc(e).Root)))));
            var envio = Soap(url + "enviarloteeventos/WsEnviarLoteEventos.svc", SvcEnvio, "ServicoEnviarLoteEventos", "EnviarLoteEventos", new XElement(SvcEnvio + "loteEventos", lote));
            Assert.Equal("201", D(envio, "cdResposta").Single().Value);

            var consulta = new XElement(SvcConsulta + "consulta", new XElement(Consulta + "eSocial", new XElement(Consulta + "consultaLoteEventos",
                new XElement(Consulta + "protocoloEnvio", D(envio, "protocoloEnvio").Single().Value))));
            XElement retorno;
            int consultas = 0;
            do retorno = Soap(url + "consultarloteeventos/WsConsultarLoteEventos.svc", SvcConsulta, "ServicoConsultarLoteEventos", "ConsultarLoteEventos", consulta);
            while (D(retorno, "cdResposta").First().Value == "101" && ++consultas < 5);
            Assert.Equal("201", D(retorno, "cdResposta").First().Value);

            var porId = D(retorno, "evento").ToDictionary(e => e.Attribute("Id").Value);
            var assinado = porId["ID1123456780000002024020110000000001"];
            Assert.NotEmpty(D(assinado, "nrRecibo").Single().Value);
            Assert.Equal("1200.50", D(D(assinado, "tot").First(t => t.Attribute("tipo").Value == "S5001"), "valor").Single().Value);
            var alterado = porId["ID1123456780000002024020110000000002"];
            Assert.Empty(D(alterado, "nrRecibo"));
            Assert.NotEmpty(D(alterado, "ocorrencia"));
        }
    }
}
