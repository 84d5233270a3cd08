/*
 * Exercises the eSocial batch send and query against a local server that is started once for the
 * class and listens at the port of the EsocialServicosUrl setting, using the program's own
 * clients. One test drives GerenciadorLote over a Jet database, changes one event after it is
 * added, and checks what the processing return leaves in the database. The other saves a
 * GerenciadorLoteEnvio to a file, reloads it, sends it and queries it through
 * GerenciadorLoteConsulta. Both tests first touch the lazy server, which also installs the
 * certificates that the clients sign and send with, so this must happen before any lot is built.
 */
using System;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Xml.Serialization;
using Welralix.DAL;
using Welralix.DAL.Models;
using Welralix.Sped;
using Welralix.Sped.Esocial;
using Xunit;
using RetornoEvento = Welralix.Sped.Esocial.RetornoEvento;
using RetornoProcessamentoLote = Welralix.Sped.Esocial.RetornoProcessamentoLote;
using EnvioLoteEventos = Welralix.Sped.Esocial.EnvioLoteEventos;

namespace Welralix.Tests
{
    /// <summary>
    /// A minimal payroll event used as batch content: it serializes as an eSocial root in the
    /// NsRemun namespace, holding one evtRemun element.
    /// </summary>
    [XmlType(AnonymousType = true, Namespace = EnvioConsultaLoteTests.NsRemun), XmlRoot("eSocial", Namespace = EnvioConsultaLoteTests.NsRemun)]
    public class EventoRemun { public EvtRemun evtRemun; }

    [XmlType(Namespace = EnvioConsultaLoteTests.NsRemun)]
    public class EvtRemun
    {
        /// <summary>
        /// Written as an attribute of evtRemun; the tests find each event's return by this value.
        /// </summary>
        [XmlAttribute] public string Id;
        public string perApur, matricula, codCateg, codLotacao;
        /// <summary>
        /// XmlElement on an array writes one vrRubr element per value with no wrapping element, so
        /// the first vrRubr of an event built by Evento holds 1000.50.
        /// </summary>
        [XmlElement] public decimal[] vrRubr;
    }

    // Sends and queries batches through 004's own clients at the address of the setting EsocialServicosUrl (App.config),
    // where the test starts the web-service stand-in.
    public class EnvioConsultaLoteTests
    {
        public const string NsRemun = "http://www.esocial.gov.br/schema/evt/evtRemun/v_S_01_03_00";
        /// <summary>
        /// Lazy, so the certificates are made and the server started only on the first read of
        /// Value; both tests then share them.
        /// </summary>
        static readonly Lazy<EsocialWs.Servidor> Servidor = new Lazy<EsocialWs.Servidor>(IniciarServidor);

        // Makes and installs the test certificates, takes the employer's as employer and transmitter, and starts the
        // stand-in on the port of the setting.
        static EsocialWs.Servidor IniciarServidor()
        {
            // Both the employer certificate and the server's pfx are read from this folder after
            // the script runs.
            string dir = Path.Combine(Environment.GetEnvironmentVariable("HOME"), ".esocialws");
            // Runs the script copied beside the test assembly with bash directly and waits for it,
            // so the certificates exist before they are read; a non-zero exit fails the setup.
            using (var p = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo("bash", Path.Combine(Path.GetDirectoryName(typeof(EnvioConsultaLoteTests).Assembly.Location), "make-certs.sh")) { UseShellExecute = false }))
            {
                p.WaitForExit();
                Assert.Equal(0, p.ExitCode);
            }
            string thumbprint = new X509Certificate2(Path.Combine(dir, "empregador.crt")).Thumbprint;
            // The same certificate serves as employer and transmitter, so Transmissor.NrInscricao
            // used by the tests is also 12345678000195.
            GerenciadorCertificados.IniciarPorThumbprints(thumbprint, thumbprint);
            Assert.Equal(TipoPessoa.Juridica, GerenciadorCertificados.Empregador.TipoPessoa);
            Assert.Equal("12345678000195", GerenciadorCertificados.Empregador.NrInscricao);

            // The setting is a format string; filling both placeholders with empty strings gives a
            // URL that can be parsed, and the server listens on its port so that it matches what
            // the clients call.
            var servidor = new EsocialWs.Servidor(new Uri(string.Format(ConfigurationManager.AppSettings["EsocialServicosUrl"], "", "")).Port,
                                                  new X509Certificate2(Path.Combine(dir, "servidor.pfx"), "esocial"));
            // A background thread, so the blocking Executar loop does not keep the test process
            // alive after the run.
            new Thread(servidor.Executar) { IsBackground = true }.Start();
            return servidor;
        }
        const string IdAssinado = "ID1123456780000002024020110000000011", IdAlterado = "ID1123456780000002024020110000000012",
                     IdDeslig = "ID1123456780000002024020110000000013";

        /// <summary>
        /// Each call builds a fresh event with rubric values 1000.50 and 200, whose sum 1200.5 is
        /// the total expected back for an accepted event.
        /// </summary>
        static EventoRemun Evento(string id) =>
            new EventoRemun { evtRemun = new EvtRemun { Id = id, perApur = "2024-01", matricula = "12", codCateg = "101", codLotacao = "D1", vrRubr = new[] { 1000.50m, 200m } } };

        static IdeEmpregador Empregador => new IdeEmpregador(1, "12.345.678/0001-95", "206-2");

        /// <summary>
        /// Picks the return entry whose Id matches (Single throws unless exactly one does) and
        /// deserializes the eSocial document carried inside it as an XML node.
        /// </summary>
        static RetornoEvento.eSocial Retorno(RetornoProcessamentoLote.eSocial ret, string id) =>
            Xml.DeserializeFromXmlNode<RetornoEvento.eSocial>(ret.retornoProcessamentoLoteEventos.retornoEventos.evento.Single(e => e.Id == id).retornoEvento);

        // Two S-1200s and an S-2299 without severance pay (so without totals) of the employee 5 (registration 12,
        // category 101), stored in a database made from Schema.sql: the batch, the receipts, the occurrence and the
        // S-5001/S-5003 totals.
        [Fact]
        public void LoteEventosEnviaEConsultaReciboOcorrenciasETotais()
        {
            // Makes sure the server and certificates exist before anything reads
            // GerenciadorCertificados.
            _ = Servidor.Value;
            string arquivo = Path.GetTempFileName();
            // A Jet connection string on the factory's connection, pointed at the empty temp file
            // that the schema script then fills.
            var db = JetSqlite.JetSqliteFactory.Instance.CreateConnection();
            db.ConnectionString = $"Provider=Microsoft.Jet.OLEDB.4.0;Data Source={arquivo};";
            db.Open();
            // Runs one statement and returns the first column of the first row; the optional value
            // binds the single ? placeholder.
            object Sql(string sql, string valor = null)
            {
                using (var cmd = db.CreateCommand())
                {
                    cmd.CommandText = sql;
                    if (valor != null) { var p = cmd.CreateParameter(); p.Value = valor; cmd.Parameters.Add(p); }
                    return cmd.ExecuteScalar();
                }
            }
            // Employee 5 with registration 12 and category 101 matches the matricula and codCateg
            // of the events, and is the FuncionarioID the totals rows must carry.
            Sql(File.ReadAllText(Path.Combine(Path.GetDirectoryName(GetType().Assembly.Location), "Schema.sql")) +
                "INSERT INTO Funcionarios (FuncionarioID, Empresa, Matricula, CategTrabalhadorEsocial) VALUES (5, 1, 12, 101)");
            // Points the DAL at this connection so the lot's saves land in this file.
            DbConnector.SetConnection(db, JetSqlite.JetSqliteFactory.Instance);
            var ger = new GerenciadorLote(GrupoEnvio.EventosPeriodicos, Empregador, new IdePessoa(1, GerenciadorCertificados.Transmissor.NrInscricao));
            // IdAssinado is added first and IdAlterado second, which fixes their positions in the
            // lot's event list.
            foreach (var id in new[] { IdAssinado, IdAlterado }) ger.AdicionarEvento(Evento(id), new EsocialMsgEvento { IdEvento = id, TipoEvento = 1200, IdRegistroWelralix = 5, DescrRegistroWelralix = "12-JOSE" });
            ger.AdicionarEvento(new Sped.Esocial.VersaoSimplificada.S2299.eSocial { evtDeslig = new Sped.Esocial.VersaoSimplificada.S2299.eSocialEvtDeslig { Id = IdDeslig,
                infoDeslig = new Sped.Esocial.VersaoSimplificada.S2299.eSocialEvtDesligInfoDeslig { mtvDeslig = "02", dtDeslig = new DateTime(2024, 1, 31) } } },
                new EsocialMsgEvento { IdEvento = IdDeslig, TipoEvento = 2299, IdRegistroWelralix = 5, DescrRegistroWelralix = "12-JOSE" });
            // All three events are expected in one lot; Single fails if the manager split them.
            var lote = ger.Lotes.Single();
            // Reads the private envelope to reach the events already added; index 1 is IdAlterado.
            var eventos = ((EnvioLoteEventos.eSocial)typeof(LoteEventos).GetField("_lote", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(lote)).envioLoteEventos.eventos.evento;
            // Changes a value after the event was added and signed, so its content no longer
            // matches its signature; the service is expected to reject that event with occurrence
            // 142 and accept the other two.
            eventos[1].Any.GetElementsByTagName("vrRubr")[0].InnerText = "9000.50";

            Assert.True(lote.EnviarLoteAoServico(out string erro), erro);
            Assert.Equal(201, lote.CodRespostaEnvio);
            Assert.NotEmpty(lote.ProtocoloEnvio);
            int consultas = 0;
            // Polls while the answer is 101, sleeping the estimated time that the answer carries;
            // ++consultas < 5 caps it at five queries, and a failed query ends the loop with erro
            // set, which the next assert catches.
            while (lote.ConsultarLoteDoServico(out erro) && lote.CodRespostaProcessamento == 101 && ++consultas < 5)
                Thread.Sleep(lote.TempoEstimadoConclusaoProcessamentoEmSegundos * 1000);
            Assert.Null(erro);
            Assert.Equal(201, lote.CodRespostaProcessamento);

            Assert.NotEmpty(Retorno(lote.RetornoProcessamento, IdAssinado).retornoEvento.recibo.nrRecibo);
            // Only the accepted payroll event carries totals, S5001 then S5003; the S-2299 has
            // none.
            Assert.Equal(new[] { "S5001", "S5003" }, lote.RetornoProcessamento.retornoProcessamentoLoteEventos.retornoEventos.evento.Single(e => e.Id == IdAssinado).tot.Select(t => t.tipo));
            var recusado = Retorno(lote.RetornoProcessamento, IdAlterado).retornoEvento;
            Assert.Null(recusado.recibo);
            Assert.Equal(142, recusado.processamento.ocorrencias.Single().codigo);

            // & concatenates in Jet SQL; status 2 is the byte that JetDatabaseTests reads back
            // after saving Processado.
            Assert.Equal($"2 {lote.ProtocoloEnvio}", Sql("SELECT Status & ' ' & ProtocoloEnvio FROM EsocialMsgLotes"));
            // The receipts of both accepted events are copied into their event rows, which are
            // looked up by event Id.
            foreach (var id in new[] { IdAssinado, IdDeslig })
                Assert.Equal(Retorno(lote.RetornoProcessamento, id).retornoEvento.recibo.nrRecibo, Sql("SELECT NrRecibo FROM EsocialMsgEventos WHERE IdEvento = ?", id));
            // The rejected event's row keeps a null receipt, and its occurrence is stored against
            // that row's Id.
            Assert.Equal(142, Convert.ToInt32(Sql("SELECT o.Codigo FROM EsocialMsgEventosOcorrencias AS o INNER JOIN EsocialMsgEventos AS e ON e.Id = o.IdEsocialMsgEvento WHERE e.IdEvento = ? AND e.NrRecibo IS NULL", IdAlterado)));
            using (var cmd = db.CreateCommand())
            {
                cmd.CommandText = "SELECT TipoEvento, TipoValor, CodDepto, FuncionarioID, DtCompetencia, Valor FROM EsocialMsgEventoRetorno ORDER BY TipoEvento";
                var totais = new System.Data.DataTable();
                totais.Load(cmd.ExecuteReader());
                // Each row is joined with invariant formatting, so the date and decimal text do
                // not depend on the machine's culture; both totals are 1200.5, which is 1000.50 +
                // 200 from the accepted event and not the 9000.50 of the rejected one.
                Assert.Equal(new[] { "5001 110 1 5 01/01/2024 00:00:00 1200.5", "5003 1 1 5 01/01/2024 00:00:00 1200.5" },
                    totais.Rows.Cast<System.Data.DataRow>().Select(r => string.Join(" ", r.ItemArray.Select(v => Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture)))));
            }
            // Closes the connection before the file it holds open is deleted.
            db.Dispose();
            File.Delete(arquivo);
        }

        [Fact]
        public void GerenciadorLoteEnvioSalvaCarregaEnviaEConsulta()
        {
            _ = Servidor.Value;
            string arquivo = Path.GetTempFileName();
            var envio = new GerenciadorLoteEnvio(GrupoEnvio.EventosPeriodicos, Empregador, new IdePessoa(1, GerenciadorCertificados.Transmissor.NrInscricao));
            envio.AdicionarEvento(IdAssinado, Evento(IdAssinado));
            // The lot is written to the temp file and read back by the path constructor below, so
            // the send goes through the saved form.
            envio.SalvarArquivo(arquivo);

            Assert.True(new GerenciadorLoteEnvio(arquivo).EnviarLoteAoServico(out var retEnvio, out string protocolo));
            Assert.Equal(201, retEnvio.retornoEnvioLoteEventos.status.cdResposta);
            // The {0} is filled on each query; the last assertion expects it to become the
            // sequential number taken from the protocol.
            var consulta = new GerenciadorLoteConsulta { CaminhoArquivoRetornoProcessamento = arquivo + "{0}" };
            RetornoProcessamentoLote.eSocial ret;
            int consultas = 0;
            // Same polling rule as the other test: at most five queries while the answer is 101.
            while (consulta.ConsultarLoteDoServico(protocolo, out ret) && ret.retornoProcessamentoLoteEventos.status.cdResposta == 101 && ++consultas < 5)
                Thread.Sleep(ret.retornoProcessamentoLoteEventos.status.tempoEstimadoConclusao * 1000);
            Assert.Equal(201, ret.retornoProcessamentoLoteEventos.status.cdResposta);
            Assert.NotEmpty(Retorno(ret, IdAssinado).retornoEvento.recibo.nrRecibo);
            Assert.True(File.Exists(arquivo + GerenciadorLoteConsulta.ObterNrSequencialProtocoloEnvio(protocolo)));
        }
    }
}
