using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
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
        const string Cnpj = "12345678000195";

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
    }
}
