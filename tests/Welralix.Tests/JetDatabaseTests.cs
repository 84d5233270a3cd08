/*
 * Checks the DAL models against a fresh database file built from Schema.sql for each test, since
 * xUnit creates a new instance per test and Dispose deletes the file. The constructor opens the
 * connection, runs the schema, seeds two employees and hands the connection to DbConnector, which
 * the models then use. Each test therefore starts with empty tables except Funcionarios. Raw SQL
 * through Executar seeds the rows the models must handle and reads back what they wrote.
 */
using System;
using System.Collections.Generic;
using System.Data.Common;
using System.IO;
using Welralix.DAL;
using Welralix.DAL.Models;
using Xunit;

namespace Welralix.Tests
{
    /// <summary>
    /// A database file made from 001's Schema.sql, opened the way the program does: the Jet stand-in's factory (this
    /// test host reads no App.config, so not through DbProviderFactories), a Jet connection string, and DbConnector.
    /// </summary>
    public class JetDatabaseTests : IDisposable
    {
        /// <summary>
        /// A unique name per instance, so no two tests share a file.
        /// </summary>
        private readonly string _path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".mdb");
        private readonly DbConnection _db;

        public JetDatabaseTests()
        {
            // Creates the file, empty, before the connection opens it.
            File.WriteAllBytes(_path, new byte[0]);
            DbProviderFactory factory = JetSqlite.JetSqliteFactory.Instance;
            _db = factory.CreateConnection();
            _db.ConnectionString = $"Provider=Microsoft.Jet.OLEDB.4.0;Data Source={_path};OLE DB Services = -2;";
            _db.Open();
            Executar(File.ReadAllText(Path.Combine(Path.GetDirectoryName(GetType().Assembly.Location), "Schema.sql")));
            // Parameters are bound by position, in the order of the ? marks.
            const string funcionario = "INSERT INTO Funcionarios (FuncionarioID, Empresa, Matricula, MatriculaEsocial, Nome, CategTrabalhadorEsocial) VALUES (?, 1, ?, ?, ?, ?)";
            // Employee 1 has an empty eSocial registration and category 701, and employee 2 has
            // M-2 and category 5; FuncionarioLido relies on both.
            Executar(funcionario, 1, 12, "", "José da Silva", 701);
            Executar(funcionario, 2, 13, "M-2", "Maria", 5);
            // Set last, after the seed, so the models see the schema and both employees.
            DbConnector.SetConnection(_db, factory);
        }

        public void Dispose()
        {
            _db.Dispose();
            File.Delete(_path);
        }

        /// <summary>
        /// Runs one statement with positional parameters and returns the first column of the first
        /// row, or null when there are no rows.
        /// </summary>
        private object Executar(string sql, params object[] valores)
        {
            using (DbCommand cmd = _db.CreateCommand())
            {
                cmd.CommandText = sql;
                foreach (object valor in valores)
                {
                    DbParameter p = cmd.CreateParameter();
                    p.Value = valor;
                    cmd.Parameters.Add(p);
                }
                return cmd.ExecuteScalar();
            }
        }

        [Fact]
        public void LoteGravadoRecebeIdEEAtualizado()
        {
            var lote = new EsocialMsgLote { Ambiente = 2, EmpregadorTipoInsc = 1, EmpregadorNrInsc = "12345678", TransmissorTipoInsc = 1, TransmissorNrInsc = "12345678000195", ProtocoloEnvio = "1.2.202401.0000001", Status = (byte)EsocialMsgLoteStatus.Enviado };
            new EsocialMsgLotesModel().Gravar(lote);
            // The first row saved in the fresh table gets Id 1, which is written back onto the
            // object.
            Assert.Equal(1, lote.Id);

            lote.Status = (byte)EsocialMsgLoteStatus.Processado;
            lote.DataHoraRecepcao = new DateTime(2024, 1, 10, 8, 30, 0);
            // With Id already set, this save updates row 1 instead of adding a row, so Obter(1)
            // sees the new status and reception time.
            new EsocialMsgLotesModel().Gravar(lote);
            EsocialMsgLote lido = new EsocialMsgLotesModel().Obter(1);
            // 2 is the byte value of Processado.
            Assert.Equal((lote.ProtocoloEnvio, (byte)2, lote.DataHoraRecepcao), (lido.ProtocoloEnvio, lido.Status, lido.DataHoraRecepcao));
        }

        private static EsocialMsgEvento Evento(string idEvento, short tipo, int idRegistro, string nrRecibo) => new EsocialMsgEvento
        {
            IdEsocialMsgLote = 1, Ambiente = 2, IdEvento = idEvento, CodEmpresa = 1, TipoEvento = tipo, Competencia = "2024-01", SubTabelaWelralix = 0,
            IdRegistroWelralix = idRegistro, DescrRegistroWelralix = "José da Silva", DataHoraProcessamento = new DateTime(2024, 1, 10, 8, 30, 0), NrRecibo = nrRecibo
        };

        [Fact]
        public void EventosGravadosComIdsDescartesEExclusaoS3000()
        {
            // An earlier send of the same admission, processed without a receipt, in another batch.
            Executar("INSERT INTO EsocialMsgEventos (IdEsocialMsgLote, Ambiente, IdEvento, CodEmpresa, TipoEvento, SubTabelaWelralix, IdRegistroWelralix, DataHoraProcessamento, NrRecibo) " +
                     "VALUES (9, 2, ?, 1, 2200, 0, 1, ?, '')", "ID1123456780000002023121500000001", new DateTime(2023, 12, 15, 10, 0, 0));
            // Row 1 is taken by the earlier send, so the new events are expected to get Ids 2 and
            // 3.
            var admissao = Evento("ID1123456780000002024011000000001", 2200, 1, "1.2.0000000000000000001");
            var folha = Evento("ID1123456780000002024011000000002", 1200, 2, "1.1.0000000000000000002");
            new EsocialMsgEventosModel().Gravar(new List<EsocialMsgEvento> { admissao, folha });

            Assert.Equal(new[] { 2, 3 }, new[] { admissao.Id, folha.Id });
            // Saving the new admission for record 1 removes the earlier row of batch 9, which has
            // no receipt.
            Assert.Equal(0, Executar("SELECT COUNT(*) FROM EsocialMsgEventos WHERE IdEsocialMsgLote = 9"));
            // The admission's receipt is copied onto employee 1's row.
            Assert.Equal(admissao.NrRecibo, Executar("SELECT NrReciboEsocial FROM Funcionarios WHERE FuncionarioID = 1"));
            // Read back in save order, with competence and receipt kept.
            List<EsocialMsgEvento> lidos = new EsocialMsgEventosModel().ObterPorIdLote(1);
            Assert.Equal(new[] { "2200 1 2024-01 1.2.0000000000000000001", "1200 2 2024-01 1.1.0000000000000000002" },
                lidos.ConvertAll(e => $"{e.TipoEvento} {e.IdRegistroWelralix} {e.Competencia} {e.NrRecibo}"));

            // S-3000 excluding the payroll event: the excluded event's rows go.
            new EsocialMsgEventosModel().Gravar(new List<EsocialMsgEvento> { Evento("ID1123456780000002024011100000003", 3000, folha.Id, "1.5.0000000000000000003") });
            // The S-3000 names the excluded event through IdRegistroWelralix = folha.Id, and
            // saving it deletes every row with that event's Id.
            Assert.Equal(0, Executar("SELECT COUNT(*) FROM EsocialMsgEventos WHERE IdEvento = ?", folha.IdEvento));
        }

        [Fact]
        public void OcorrenciasERetornosGravados()
        {
            var ocorrencias = new EsocialMsgEventosOcorrenciasModel();
            ocorrencias.Gravar(new List<EsocialMsgEventosOcorrencias> { new EsocialMsgEventosOcorrencias { IdEsocialMsgEvento = 7, Tipo = 1, Codigo = 1001, Descricao = "Erro" },
                                                                          new EsocialMsgEventosOcorrencias { IdEsocialMsgEvento = 7, Tipo = 2, Codigo = 1002, Descricao = "Alerta" } });
            // A second save for event 7 is expected to replace the first save's occurrences, so
            // the first code read is 1003 and not 1001.
            ocorrencias.Gravar(new List<EsocialMsgEventosOcorrencias> { new EsocialMsgEventosOcorrencias { IdEsocialMsgEvento = 7, Tipo = 1, Codigo = 1003, Descricao = "Outro" } });
            Assert.Equal(1003, Convert.ToInt32(Executar("SELECT Codigo FROM EsocialMsgEventosOcorrencias WHERE IdEsocialMsgEvento = 7")));

            var evento = new EsocialMsgEvento { Id = 7 };
            // Each row takes its event Id from DbEvento, so both rows are stored under event 7.
            new EsocialMsgEventoRetornoModel().Gravar(new List<EsocialMsgEventoRetorno> {
                new EsocialMsgEventoRetorno { DbEvento = evento, FuncionarioID = 1, DtCompetencia = new DateTime(2024, 1, 1), TipoEvento = 5001, TipoValor = 11, Valor = 150.25m },
                new EsocialMsgEventoRetorno { DbEvento = evento, FuncionarioID = 1, DtCompetencia = new DateTime(2024, 1, 1), TipoEvento = 5001, TipoValor = 12, Valor = 10m } });
            // 150.25 + 10 = 160.25 when both rows are stored for that event and month.
            Assert.Equal(160.25m, Convert.ToDecimal(Executar("SELECT SUM(Valor) FROM EsocialMsgEventoRetorno WHERE IdEsocialMsgEvento = 7 AND DtCompetencia = ?", new DateTime(2024, 1, 1))));
        }

        [Fact]
        public void FuncionarioLido()
        {
            string matricula = null, categoria = null;
            // Employee 1's empty MatriculaEsocial falls back to Matricula 12, and category 701
            // comes back as text.
            new FuncionariosModel().ObterMatriculaCategoria(1, ref matricula, ref categoria);
            Assert.Equal(("12", "701"), (matricula, categoria));
            new FuncionariosModel().ObterMatriculaCategoria(2, ref matricula, ref categoria);
            // A MatriculaEsocial that is set is used as it is, and category 5 is padded to three
            // digits.
            Assert.Equal(("M-2", "005"), (matricula, categoria));
        }
    }
}
