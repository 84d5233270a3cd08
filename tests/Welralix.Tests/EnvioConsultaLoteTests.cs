using System;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using Welralix.DAL.Models;
using Welralix.Sped;
using Welralix.Sped.Esocial;
using Xunit;
using RetornoEvento = Welralix.Sped.Esocial.RetornoEvento;
using RetornoProcessamentoLote = Welralix.Sped.Esocial.RetornoProcessamentoLote;
using EnvioLoteEventos = Welralix.Sped.Esocial.EnvioLoteEventos;

namespace Welralix.Tests
{
    // Sends and queries batches through 004's own clients at the address of the setting EsocialServicosUrl (App.config),
    // where the test starts the web-service stand-in.
    [Collection("EsocialWs")]
    public class EnvioConsultaLoteTests
    {
        static readonly Lazy<EsocialWs.Servidor> Servidor = new Lazy<EsocialWs.Servidor>(() =>
            EsocialWsTests.IniciarServidor(new Uri(string.Format(ConfigurationManager.AppSettings["EsocialServicosUrl"], "", "")).Port));
        const string IdAssinado = "ID1123456780000002024020110000000011", IdAlterado = "ID1123456780000002024020110000000012";

        static EventoRemun Evento(string id) =>
            new EventoRemun { evtRemun = new EvtRemun { Id = id, perApur = "2024-01", matricula = "12", codCateg = "101", codLotacao = "D1", vrRubr = new[] { 1000.50m, 200m } } };

        static IdeEmpregador Empregador => new IdeEmpregador(1, "12.345.678/0001-95", "206-2");

        static RetornoEvento.eSocial Retorno(RetornoProcessamentoLote.eSocial ret, string id) =>
            Xml.DeserializeFromXmlNode<RetornoEvento.eSocial>(ret.retornoProcessamentoLoteEventos.retornoEventos.evento.Single(e => e.Id == id).retornoEvento);

        [Fact]
        public void LoteEventosEnviaEConsultaReciboOcorrenciasETotais()
        {
            _ = Servidor.Value;
            var ger = new GerenciadorLote(GrupoEnvio.Periodicos, Empregador, new IdePessoa(1, GerenciadorCertificados.Transmissor.NrInscricao));
            foreach (var id in new[] { IdAssinado, IdAlterado }) ger.AdicionarEvento(Evento(id), new EsocialMsgEvento { IdEvento = id });
            var lote = ger.Lotes.Single();
            var eventos = ((EnvioLoteEventos.eSocial)typeof(LoteEventos).GetField("_lote", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(lote)).envioLoteEventos.eventos.evento;
            eventos[1].Any.GetElementsByTagName("vrRubr")[0].InnerText = "9000.50";

            Assert.True(lote.EnviarLoteAoServico(out string erro), erro);
            Assert.Equal(201, lote.CodRespostaEnvio);
            Assert.NotEmpty(lote.ProtocoloEnvio);
            int consultas = 0;
            while (lote.ConsultarLoteDoServico(out erro) && lote.CodRespostaProcessamento == 101 && ++consultas < 5)
                Thread.Sleep(lote.TempoEstimadoConclusaoProcessamentoEmSegundos * 1000);
            Assert.Null(erro);
            Assert.Equal(201, lote.CodRespostaProcessamento);

            Assert.NotEmpty(Retorno(lote.RetornoProcessamento, IdAssinado).retornoEvento.recibo.nrRecibo);
            Assert.Equal(new[] { "S5001", "S5003" }, lote.RetornoProcessamento.retornoProcessamentoLoteEventos.retornoEventos.evento.Single(e => e.Id == IdAssinado).tot.Select(t => t.tipo));
            var recusado = Retorno(lote.RetornoProcessamento, IdAlterado).retornoEvento;
            Assert.Null(recusado.recibo);
            Assert.Equal(142, recusado.processamento.ocorrencias.Single().codigo);
        }

        [Fact]
        public void GerenciadorLoteEnvioSalvaCarregaEnviaEConsulta()
        {
            _ = Servidor.Value;
            string arquivo = Path.GetTempFileName();
            var envio = new GerenciadorLoteEnvio(GrupoEnvio.Periodicos, Empregador, new IdePessoa(1, GerenciadorCertificados.Transmissor.NrInscricao));
            envio.AdicionarEvento(IdAssinado, Evento(IdAssinado));
            envio.SalvarArquivo(arquivo);

            Assert.True(new GerenciadorLoteEnvio(arquivo).EnviarLoteAoServico(out var retEnvio, out string protocolo));
            Assert.Equal(201, retEnvio.retornoEnvioLoteEventos.status.cdResposta);
            var consulta = new GerenciadorLoteConsulta { CaminhoArquivoRetornoProcessamento = arquivo + "{0}" };
            RetornoProcessamentoLote.eSocial ret;
            int consultas = 0;
            while (consulta.ConsultarLoteDoServico(protocolo, out ret) && ret.retornoProcessamentoLoteEventos.status.cdResposta == 101 && ++consultas < 5)
                Thread.Sleep(ret.retornoProcessamentoLoteEventos.status.tempoEstimadoConclusao * 1000);
            Assert.Equal(201, ret.retornoProcessamentoLoteEventos.status.cdResposta);
            Assert.NotEmpty(Retorno(ret, IdAssinado).retornoEvento.recibo.nrRecibo);
            Assert.True(File.Exists(arquivo + GerenciadorLoteConsulta.ObterNrSequencialProtocoloEnvio(protocolo)));
        }
    }
}
