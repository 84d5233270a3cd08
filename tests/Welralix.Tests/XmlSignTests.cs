/*
 * Checks that an object signed by Xml.SerializeToXmlDocAndSign gets an XML-DSig signature that
 * verifies, and stops verifying once the signed content is edited. Each run makes a fresh
 * self-signed RSA certificate with the openssl command line in a new temp directory, so openssl
 * must be on the path. Verification takes the signature's key from its own key info.
 */
using System;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Xml;
using System.Xml.Serialization;
using Welralix.Sped;
using Xunit;

namespace Welralix.Tests
{
    [XmlType(Namespace = "http://example.test/evt")]
    [XmlRoot("evento", Namespace = "http://example.test/evt")]
    public class EventoTeste
    {
        public string valor;
    }

    public class XmlSignTests
    {
        internal static X509Certificate2 CertificadoTeste()
        {
            string dir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            System.IO.Directory.CreateDirectory(dir);
            Openssl(dir, "req -x509 -newkey rsa:2048 -nodes -keyout k.pem -out c.pem -subj /CN=Teste -days 30");
            // The pass:x export password must match the "x" used to load the PFX on the next line.
            Openssl(dir, "pkcs12 -export -in c.pem -inkey k.pem -out c.pfx -passout pass:x -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1");
            return new X509Certificate2(System.IO.Path.Combine(dir, "c.pfx"), "x", X509KeyStorageFlags.Exportable);
        }

        private static void Openssl(string dir, string args)
        {
            var psi = new System.Diagnostics.ProcessStartInfo("openssl", args) { WorkingDirectory = dir, UseShellExecute = false, RedirectStandardError = true };
            using (var p = System.Diagnostics.Process.Start(psi))
            {
                // Stderr is redirected, so it is drained before waiting; a full pipe could
                // otherwise block openssl.
                p.StandardError.ReadToEnd();
                p.WaitForExit();
                Assert.Equal(0, p.ExitCode);
            }
        }

        private static bool Verifica(XmlDocument doc)
        {
            var signed = new SignedXml(doc);
            // If no Signature element exists in the XML-DSig namespace, LoadXml receives null and
            // throws.
            signed.LoadXml((XmlElement)doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
            return signed.CheckSignature();
        }

        [Fact]
        public void AssinaturaVerificaEFalhaQuandoAlterada()
        {
            XmlDocument doc = Xml.SerializeToXmlDocAndSign(new EventoTeste { valor = "123" }, CertificadoTeste());
            Assert.Equal("evento", doc.DocumentElement.LocalName);
            Assert.True(Verifica(doc));

            // The test expects that editing text inside the signed element invalidates the digest.
            doc.DocumentElement["valor"].InnerText = "124";
            Assert.False(Verifica(doc));
        }
    }
}
