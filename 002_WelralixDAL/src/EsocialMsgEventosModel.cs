/*
 * Reads and saves the eSocial events of one lote through a data adapter and a table shared by
 * every method, so each read or save first reloads the table with that lote's rows. Gravar updates
 * existing rows or adds new ones, matched by IdEvento and IdRegistroWelralix. Along the way it
 * runs direct commands on the same connection: it deletes superseded sends that have no receipt,
 * copies receipts to employees for 2200 and 2300 events, and deletes events cancelled by a 3000.
 * After the single Update, new Ids come from @@IDENTITY in OnRowUpdated and are copied back onto
 * the caller's objects.
 */
using Welralix.DAL.Models;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;

namespace Welralix.DAL
{
    public class EsocialMsgEventosModel : IDisposable
    {
        private DbDataAdapter _adapter;
        private DataTable _table;

        private DbCommand CreateCommandSelectByIdLote(int idLote)
        {
            var cmd = DbConnector.Connection.CreateCommand();

            cmd.CommandType = CommandType.Text;
            cmd.CommandText = $"SELECT * FROM EsocialMsgEventos WHERE IdEsocialMsgLote = {idLote}";

            return cmd;
        }

        private void FillTableByIdLote(int idLote)
        {
            using (DbCommand cmd = CreateCommandSelectByIdLote(idLote))
            {
                _adapter.SelectCommand = cmd;

                // The table has columns but no primary key, because a plain Fill adds none.
                // Without Clear, Fill would append these rows after the earlier ones.
                _table.Clear();
                _adapter.Fill(_table);
            }
        }

        /// <summary>
        /// Maps null to DBNull.Value, the value ADO.NET sends as SQL NULL. Parameters are
        /// positional, so the call order must follow the ? marks.
        /// </summary>
        private static void AddParameter(DbCommand cmd, object value)
        {
            DbParameter param = cmd.CreateParameter();

            param.Value = value ?? DBNull.Value;

            cmd.Parameters.Add(param);
        }

        /// <summary>
        /// Vamos definir o valor da coluna Id no Parent Row (da tabela principal), aps o insert.
        /// Depois, usar esse valor nas colunas que contm referncia  coluna Id na tabela principal.
        /// Para ter algum resultado, a tabela EsocialMsgEventos precisa ter uma relao com a tabela EsocialMsgEventosOcorrencias
        /// </summary>
        private static void OnRowUpdated(object sender, OleDbRowUpdatedEventArgs e)
        {
            // Only inserts need a new Id; updated rows already carry theirs.
            if (e.StatementType == StatementType.Insert)
            {
                using (DbCommand cmd = DbConnector.Connection.CreateCommand())
                {
                    cmd.CommandType = CommandType.Text;
                    // @@IDENTITY gives the last identity generated on this connection. The
                    // adapter's commands use this same connection, so this is the row just
                    // inserted, and it must be read here before the next insert.
                    cmd.CommandText = "SELECT @@IDENTITY";

                    e.Row["Id"] = (int)cmd.ExecuteScalar();
                }

                // SkipCurrentRow stops the adapter from overwriting the row with its own refresh,
                // keeping the Id just assigned; it also leaves the row Added, so it is accepted here
                // and a later Gravar does not insert it again.
                e.Row.AcceptChanges();
                e.Status = UpdateStatus.SkipCurrentRow;
            }
        }

        private void DescartarEnvioAnterior(EsocialMsgEvento evento)
        {
            using (DbCommand cmd = DbConnector.Connection.CreateCommand())
            {
                cmd.CommandType = CommandType.Text;

                string prefixoIdEvento = evento.IdEvento;

                // Keeps at most 17 characters. A shorter id stays whole, and then Left(IdEvento,
                // 17) only equals it on a row with the same IdEvento, which IdEvento <> ?
                // excludes, so nothing is deleted. A null IdEvento throws here.
                if (prefixoIdEvento.Length >= 17)
                {
                    prefixoIdEvento = prefixoIdEvento.Substring(0, 17);
                }

                // Deletes other rows for the same environment, company, event type, subtable and
                // record whose IdEvento differs but shares the 17-character prefix, and that were
                // processed without getting a receipt.
                cmd.CommandText = "DELETE * FROM EsocialMsgEventos" +
                    $" WHERE Ambiente = {evento.Ambiente}" +
                    " AND IdEvento <> ? AND Left(IdEvento, 17) = ?" +
                    $" AND CodEmpresa = {evento.CodEmpresa}" +
                    $" AND TipoEvento = {evento.TipoEvento}" +
                    $" AND SubTabelaWelralix = {evento.SubTabelaWelralix}" +
                    $" AND IdRegistroWelralix = {evento.IdRegistroWelralix}" +
                    " AND DataHoraProcessamento Is Not Null AND (NrRecibo = '' OR NrRecibo Is Null)";

                // Order matters: the first ? is the IdEvento to exclude, the second is the prefix.
                AddParameter(cmd, evento.IdEvento);
                AddParameter(cmd, prefixoIdEvento);

                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Stores the event's receipt number on the employee, using IdRegistroWelralix as the
        /// FuncionarioID.
        /// </summary>
        private void AtualizarNrReciboFuncionario(EsocialMsgEvento evento)
        {
            using (DbCommand cmd = DbConnector.Connection.CreateCommand())
            {
                cmd.CommandType = CommandType.Text;
                cmd.CommandText = "UPDATE Funcionarios SET " +
                                  "NrReciboEsocial = ?" +
                                  $" WHERE FuncionarioID = {evento.IdRegistroWelralix}";

                AddParameter(cmd, evento.NrRecibo);

                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// For an event of type 3000, IdRegistroWelralix holds the Id of the event it cancels; every
        /// row in the same environment sharing that event's IdEvento is deleted.
        /// </summary>
        private void ExcluirEventoPorS3000(EsocialMsgEvento evento)
        {
            using (DbCommand cmd = DbConnector.Connection.CreateCommand())
            {
                cmd.CommandType = CommandType.Text;
                cmd.CommandText = "DELETE * FROM EsocialMsgEventos" +
                                  $" WHERE Ambiente = {evento.Ambiente}" +
                                  $" AND IdEvento = (SELECT IdEvento FROM EsocialMsgEventos WHERE Id = {evento.IdRegistroWelralix})";

                cmd.ExecuteNonQuery();
            }
        }

        public void Dispose()
        {
            _adapter?.Dispose();

            GC.SuppressFinalize(this);
        }

        public EsocialMsgEventosModel()
        {
            _adapter = DbConnector.ProviderFactory.CreateDataAdapter();
            _table = new DataTable();

            using (DbCommand cmd = DbConnector.Connection.CreateCommand())
            {
                cmd.CommandType = CommandType.Text;
                // Filling with Id = 0 gives the table the query's columns. The command builder
                // derives the insert, update and delete commands from this SELECT, and
                // OverwriteChanges makes them match by primary key only.
                cmd.CommandText = "SELECT * FROM EsocialMsgEventos WHERE Id = 0";

                _adapter.SelectCommand = cmd;

                _adapter.Fill(_table);

                DbCommandBuilder cmdBuilder = DbConnector.ProviderFactory.CreateCommandBuilder();

                cmdBuilder.ConflictOption = ConflictOption.OverwriteChanges;
                cmdBuilder.DataAdapter = _adapter;

                _adapter.DeleteCommand = cmdBuilder.GetDeleteCommand();
                _adapter.InsertCommand = cmdBuilder.GetInsertCommand();
                _adapter.UpdateCommand = cmdBuilder.GetUpdateCommand();
            }

            // The handler is attached only to an OleDb adapter; with another provider, nothing
            // fills in the Id of inserted rows.
            if (_adapter is OleDbDataAdapter oleDbAdapter)
            {
                oleDbAdapter.RowUpdated += OnRowUpdated;
            }
        }

        public List<EsocialMsgEvento> ObterPorIdLote(int idLote)
        {
            FillTableByIdLote(idLote);

            var eventos = new List<EsocialMsgEvento>();

            foreach (DataRow row in _table.Rows)
            {
                // These casts unbox, so each column must hold exactly the cast type and no DBNull.
                // Only Competencia, DataHoraProcessamento and NrRecibo accept DBNull, and the two
                // strings become empty.
                var evento = new EsocialMsgEvento
                {
                    Id = (int)row["Id"],
                    IdEsocialMsgLote = (int)row["IdEsocialMsgLote"],
                    Ambiente = (byte)row["Ambiente"],
                    IdEvento = (string)row["IdEvento"],
                    CodEmpresa = (short)row["CodEmpresa"],
                    TipoEvento = (short)row["TipoEvento"],
                    Competencia = row["Competencia"] == DBNull.Value ? string.Empty : (string)row["Competencia"],
                    IndPeriodoApuracao = (byte)row["IndPeriodoApuracao"],
                    SubTabelaWelralix = (byte)row["SubTabelaWelralix"],
                    IdRegistroWelralix = (int)row["IdRegistroWelralix"],
                    DescrRegistroWelralix = (string)row["DescrRegistroWelralix"],
                    DataHoraProcessamento = row["DataHoraProcessamento"] != DBNull.Value ? (DateTime?)row["DataHoraProcessamento"] : null,
                    NrRecibo = row["NrRecibo"] == DBNull.Value ? string.Empty : (string)row["NrRecibo"],
                };

                eventos.Add(evento);
            }

            return eventos;
        }

        public void Gravar(List<EsocialMsgEvento> eventos)
        {
            if (eventos.Count == 0)
            {
                return;
            }

            // Only the first event's lote is loaded, so an event from another lote is never
            // matched and is added as a new row.
            FillTableByIdLote(eventos[0].IdEsocialMsgLote);

            foreach (EsocialMsgEvento evento in eventos)
            {
                // Runs against the database at once, before this event's row is written by Update.
                DescartarEnvioAnterior(evento);

                // Single quotes are doubled for the DataTable filter, and a null IdEvento is
                // compared as an empty string. With no match a new row is built; otherwise the
                // first match is overwritten.
                DataRow[] rows = _table.Select($"IdEvento='{evento.IdEvento?.Replace("'", "''")}' AND IdRegistroWelralix={evento.IdRegistroWelralix}");
                bool isNew = rows.GetLength(0) == 0;

                DataRow row = isNew ? _table.NewRow() : rows[0];

                row["IdEsocialMsgLote"] = evento.IdEsocialMsgLote;
                row["Ambiente"] = evento.Ambiente;
                row["IdEvento"] = evento.IdEvento;
                row["CodEmpresa"] = evento.CodEmpresa;
                row["TipoEvento"] = evento.TipoEvento;
                row["Competencia"] = evento.Competencia;
                row["IndPeriodoApuracao"] = evento.IndPeriodoApuracao;
                row["SubTabelaWelralix"] = evento.SubTabelaWelralix;
                row["IdRegistroWelralix"] = evento.IdRegistroWelralix;

                // Cuts descriptions longer than 255 characters to their first 255; null passes
                // through unchanged.
                if (evento.DescrRegistroWelralix?.Length > 255)
                {
                    row["DescrRegistroWelralix"] = evento.DescrRegistroWelralix.Substring(0, 255);
                }
                else
                {
                    row["DescrRegistroWelralix"] = evento.DescrRegistroWelralix;
                }

                row["DataHoraProcessamento"] = (object)evento.DataHoraProcessamento ?? DBNull.Value;
                row["NrRecibo"] = evento.NrRecibo;

                if (isNew)
                {
                    _table.Rows.Add(row);
                }

                // For 2200 and 2300 events that have a receipt, the receipt is copied to the
                // employee at once, outside the adapter's Update, so it stays even if that Update
                // later fails.
                if (evento.TipoEvento == 2200 || evento.TipoEvento == 2300)
                {
                    if (!string.IsNullOrEmpty(evento.NrRecibo))
                    {
                        AtualizarNrReciboFuncionario(evento);
                    }
                }

                if (evento.TipoEvento == 3000 && !string.IsNullOrEmpty(evento.NrRecibo))
                {
                    // Vamos excluir o evento recepcionado pelo eSocial para nao ficar repetido junto com o 3000 que fora enviado
                    ExcluirEventoPorS3000(evento);
                }
            }

            // Sends every added and modified row. On OleDb, OnRowUpdated sets each inserted row's
            // Id before the loop below reads it.
            _adapter.Update(_table);

            // Vamos atualizar a lista 'eventos' com o numero do Id que fora gravado na base de dados acima
            foreach (DataRow row in _table.Rows)
            {
                // Matches rows back to events by IdEvento and IdRegistroWelralix, the same key used
                // for the lookup above.
                EsocialMsgEvento evento = eventos.Find(e => e.IdEvento == (string)row["IdEvento"] &
                                                            e.IdRegistroWelralix == (int)row["IdRegistroWelralix"]);
                
                // Rows of the lote that are not in the list find no event and are skipped. If two
                // events share the key, only the first one found gets the Id.
                if (evento != null)
                {
                    evento.Id = (int)row["Id"];
                }
            }
        }
    }
}
