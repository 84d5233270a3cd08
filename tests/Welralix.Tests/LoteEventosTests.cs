/*
 * Checks the lot envelope and the service's return format without any server. One test signs two
 * S-1280 events into a GerenciadorLote and checks, in the serialized envelope, the group, the
 * employer number and each event's XML signature. Another parses a hand-written processing return
 * whose events carry nested eSocial documents as XML nodes. The last checks how a send protocol is
 * shortened.
 */
using System.Linq;
using System.Reflection;
using System.Security.Cryptography.Xml;
using System.Xml;
using System.Xml.Linq;
using Welralix.DAL.Models;
using Welralix.Sped;
using Welralix.Sped.Esocial;
using Xunit;
using S1280 = Welralix.Sped.Esocial.VersaoCompleta.S1280;

namespace Welralix.Tests
{
    public class LoteEventosTests
    {
        [Fact]
        public void LoteComDoisEventosAssinadosSerializaNoEnvelope()
        {
            // The employer's signing certificate, as the selection dialog would leave it.
            typeof(Certificado).GetField("_certificate", BindingFlags.NonPublic | BindingFlags.Instance)
                .SetValue(GerenciadorCertificados.Empregador, XmlSignTests.CertificadoTeste());
            // Events added below are signed with that certificate, so the reflection above must
            // run first.
            var ger = new GerenciadorLote(GrupoEnvio.EventosPeriodicos, new IdeEmpregador(1, "12.345.678/0001-95", "206-2"), new IdePessoa(1, "12345678000195"));
            foreach (var id in new[] { "ID1123456780000002024010112000000001", "ID1123456780000002024010112000000002" })
            {
                // A minimal S-1280 carrying the Id, which the envelope's evento element is
                // expected to repeat.
                var evt = new S1280.eSocial { evtInfoComplPer = new S1280.eSocialEvtInfoComplPer { Id = id, ideEvento = new S1280.TIdeEveFopag { indRetif = S1280.TIdeEventoIndRetificacao.Original, perApur = "2024-01" } } };
                ger.AdicionarEvento(evt, new EsocialMsgEvento { IdEvento = id, TipoEvento = 1280 });
            }

            // The envelope is private to LoteEventos, so it is read by reflection and serialized
            // in the form the service would receive.
            object lote = typeof(LoteEventos).GetField("_lote", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(ger.Lotes[0]);
            XElement env = Xml.SerializeToXDoc(lote).Root;
            XNamespace ns = "http://www.esocial.gov.br/schema/lote/eventos/envio/v1_1_1";
            var envio = env.Element(ns + "envioLoteEventos");
            // EventosPeriodicos serializes as group 3.
            Assert.Equal("3", (string)envio.Attribute("grupo"));
            // The employer number is cut to its first eight digits with punctuation removed:
            // 12.345.678/0001-95 gives 12345678.
            Assert.Equal("12345678", (string)envio.Element(ns + "ideEmpregador").Element(ns + "nrInsc"));
            var eventos = envio.Element(ns + "eventos").Elements(ns + "evento").ToList();
            Assert.Equal(2, eventos.Count);
            foreach (var evento in eventos)
            {
                // PreserveWhitespace and DisableFormatting keep the signed text as it was
                // produced; reformatting would change the digest and fail CheckSignature.
                var doc = new XmlDocument { PreserveWhitespace = true };
                doc.LoadXml(evento.Elements().Single().ToString(SaveOptions.DisableFormatting));
                // The event element inside the eSocial root carries the same Id as its evento
                // wrapper.
                Assert.Equal((string)evento.Attribute("Id"), doc.DocumentElement.FirstChild.Attributes["Id"].Value);
                var signed = new SignedXml(doc);
                // CheckSignature with no key uses the key in the signature's KeyInfo, so this
                // checks the content against the certificate embedded at signing.
                signed.LoadXml((XmlElement)doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                Assert.True(signed.CheckSignature());
            }
        }

        [Fact]
        public void RetornoProcessamentoDesserializaReciboOcorrenciasETotal()
        {
            // Two events: ID1 is accepted with a receipt and an S5001 total, and ID2 is rejected
            // with one occurrence and no receipt.
            const string xml = @"<eSocial xmlns='http://www.esocial.gov.br/schema/lote/eventos/envio/retornoProcessamento/v1_3_0'>
<retornoProcessamentoLoteEventos><status><cdResposta>201</cdResposta><descResposta>ok</descResposta><tempoEstimadoConclusao>0</tempoEstimadoConclusao></status>
<retornoEventos>
<evento Id='ID1'><retornoEvento><eSocial xmlns='http://www.esocial.gov.br/schema/evt/retornoEvento/v1_2_1'><retornoEvento Id='ID1'>
 <processamento><cdResposta>201</cdResposta><descResposta>ok</descResposta><dhProcessamento>2024-02-01T10:00:00</dhProcessamento></processamento>
 <recibo><nrRecibo>1.1.0000000000000000001</nrRecibo></recibo></retornoEvento></eSocial></retornoEvento>
 <tot tipo='S5001'><eSocial xmlns='http://www.esocial.gov.br/schema/evt/evtBasesTrab/v_S_01_03_00'><evtBasesTrab Id='ID9'>
  <ideEvento><indApuracao>1</indApuracao><perApur>2024-01</perApur></ideEvento>
  <infoCpCalc><tpCR>108201</tpCR><vrCpSeg>110.00</vrCpSeg><vrDescSeg>110.00</vrDescSeg></infoCpCalc>
  <infoCp><ideEstabLot><codLotacao>D12</codLotacao><infoCategIncid><matricula>M1</matricula><codCateg>101</codCateg>
   <infoBaseCS><ind13>0</ind13><tpValor>11</tpValor><valor>1000.00</valor></infoBaseCS></infoCategIncid></ideEstabLot></infoCp>
 </evtBasesTrab></eSocial></tot></evento>
<evento Id='ID2'><retornoEvento><eSocial xmlns='http://www.esocial.gov.br/schema/evt/retornoEvento/v1_2_1'><retornoEvento Id='ID2'>
 <processamento><cdResposta>401</cdResposta><descResposta>erro</descResposta><dhProcessamento>2024-02-01T10:00:00</dhProcessamento>
 <ocorrencias><ocorrencia><tipo>1</tipo><codigo>106</codigo><descricao>Falta</descricao><localizacao>/eSocial</localizacao></ocorrencia></ocorrencias>
 </processamento></retornoEvento></eSocial></retornoEvento></evento>
</retornoEventos></retornoProcessamentoLoteEventos></eSocial>";
            // Only the outer return is typed here; each retornoEvento and tot keeps its inner
            // eSocial document as a node, which is deserialized separately below.
            var ret = Xml.DeserializeFromXNode<Welralix.Sped.Esocial.RetornoProcessamentoLote.eSocial>(XElement.Parse(xml));
            Assert.Equal(201, ret.retornoProcessamentoLoteEventos.status.cdResposta);
            var eventos = ret.retornoProcessamentoLoteEventos.retornoEventos.evento;
            Assert.Equal(2, eventos.Length);

            var aceito = Xml.DeserializeFromXmlNode<Welralix.Sped.Esocial.RetornoEvento.eSocial>(eventos[0].retornoEvento);
            Assert.Equal("ID1", aceito.retornoEvento.Id);
            Assert.Equal("1.1.0000000000000000001", aceito.retornoEvento.recibo.nrRecibo);
            Assert.Equal("S5001", eventos[0].tot[0].tipo);
            // The total's Any node is read with the S5001 type, which turns the text 110.00 into a
            // decimal.
            var tot = Xml.DeserializeFromXmlNode<Welralix.Sped.Esocial.VersaoSimplificada.S5001.eSocial>(eventos[0].tot[0].Any).evtBasesTrab;
            Assert.Equal("2024-01", tot.ideEvento.perApur);
            Assert.Equal(110.00m, tot.infoCpCalc[0].vrCpSeg);
            var categ = tot.infoCp.ideEstabLot[0].infoCategIncid[0];
            Assert.Equal("M1", categ.matricula);
            Assert.Equal(new[] { 11, 0 }, new[] { categ.infoBaseCS[0].tpValor, categ.infoBaseCS[0].ind13 });
            Assert.Equal(1000.00m, categ.infoBaseCS[0].valor);

            var recusado = Xml.DeserializeFromXmlNode<Welralix.Sped.Esocial.RetornoEvento.eSocial>(eventos[1].retornoEvento).retornoEvento;
            Assert.Null(recusado.recibo);
            var ocor = recusado.processamento.ocorrencias.Single();
            // tipo is a byte, so the expected value is boxed as a byte for the comparison to hold.
            Assert.Equal(new object[] { (byte)1, 106, "Falta" }, new object[] { ocor.tipo, ocor.codigo, ocor.descricao });
        }

        [Fact]
        public void ProtocoloResumido()
        {
            // Keeps the second part, 2, and the last part without its leading zeros, 42, joined by
            // a dot.
            Assert.Equal("2.42", GerenciadorLote.ObterNrProtocoloEnvioResumido("1.2.202401.0000000000000000042"));
            // Empty input gives an empty string, not an exception.
            Assert.Equal(string.Empty, GerenciadorLote.ObterNrProtocoloEnvioResumido(""));
        }
    }
}
