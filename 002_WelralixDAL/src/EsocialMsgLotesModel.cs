/*
 * Reads and saves single rows of EsocialMsgLotes by Id through a data adapter and a table shared
 * by both methods. The constructor derives insert, update and delete commands from the schema of a
 * query by Id. Obter loads a row and maps it to a model. Gravar inserts a lote whose Id is 0 and
 * then reads its new Id with @@IDENTITY, or reloads and updates an existing one.
 */
using Welralix.DAL.Models;
using System;
using System.Data;
using System.Data.Common;

namespace Welralix.DAL
{
    public class EsocialMsgLotesModel : IDisposable
    {
        private DbDataAdapter _adapter;
        private DataTable _table;

        private DbCommand CreateCommandSelectById(int id)
        {
            var cmd = DbConnector.Connection.CreateCommand();

            cmd.CommandType = CommandType.Text;

            cmd.CommandText = $"SELECT * FROM EsocialMsgLotes WHERE Id = {id}";

            return cmd;
        }

        /// <summary>
        /// Each read replaces the contents of _table, so Rows[0] is the row for this id; an
        /// unknown id throws.
        /// </summary>
        private DataRow GetRow(int id)
        {
            _table.Clear();

            using (DbCommand cmd = CreateCommandSelectById(id))
            {
                _adapter.SelectCommand = cmd;

                _adapter.Fill(_table);
            }

            return _table.Rows[0];
        }

        public void Dispose()
        {
            _adapter?.Dispose();

            GC.SuppressFinalize(this);
        }

        public EsocialMsgLotesModel()
        {
            _adapter = DbConnector.ProviderFactory.CreateDataAdapter();
            _table = new DataTable();

            using (DbCommand cmd = CreateCommandSelectById(0))
            {
                _adapter.SelectCommand = cmd;

                // FillSchema gives the table its columns and key without loading any row.
                _adapter.FillSchema(_table, SchemaType.Source);

                DbCommandBuilder cmdBuilder = DbConnector.ProviderFactory.CreateCommandBuilder();

                cmdBuilder.ConflictOption = ConflictOption.OverwriteChanges;
                cmdBuilder.DataAdapter = _adapter;

                _adapter.DeleteCommand = cmdBuilder.GetDeleteCommand();
                _adapter.InsertCommand = cmdBuilder.GetInsertCommand();
                _adapter.UpdateCommand = cmdBuilder.GetUpdateCommand();
            }
        }

        public EsocialMsgLote Obter(int id)
        {
            // A missing id throws in GetRow. The casts unbox, so each column must hold exactly the
            // cast type, and only DataHoraRecepcao may be DBNull.
            DataRow row = GetRow(id);

            return new EsocialMsgLote
            {
                Id = (int)row["Id"],
                Ambiente = (byte)row["Ambiente"],
                EmpregadorTipoInsc = (byte)row["EmpregadorTipoInsc"],
                EmpregadorNrInsc = (string)row["EmpregadorNrInsc"],
                TransmissorTipoInsc = (byte)row["TransmissorTipoInsc"],
                TransmissorNrInsc = (string)row["TransmissorNrInsc"],
                ProtocoloEnvio = (string)row["ProtocoloEnvio"],
                DataHoraRecepcao = row["DataHoraRecepcao"] != DBNull.Value ? (DateTime?)row["DataHoraRecepcao"] : null,
                Status = (byte)row["Status"],
            };
        }

        public void Gravar(EsocialMsgLote lote)
        {
            // A lote without ProtocoloEnvio is not saved at all, and a new one keeps Id 0.
            if (string.IsNullOrEmpty(lote.ProtocoloEnvio))
            {
                return;
            }

            DataRow row;

            // Id 0 marks a new lote. Otherwise GetRow reloads the stored row, replacing the
            // table's contents, and that row is overwritten.
            if (lote.Id == 0)
            {
                row = _table.NewRow();
            }
            else
            {
                row = GetRow(lote.Id);
            }

            row["Ambiente"] = lote.Ambiente;
            row["EmpregadorTipoInsc"] = lote.EmpregadorTipoInsc;
            row["EmpregadorNrInsc"] = lote.EmpregadorNrInsc;
            row["TransmissorTipoInsc"] = lote.TransmissorTipoInsc;
            row["TransmissorNrInsc"] = lote.TransmissorNrInsc;
            row["ProtocoloEnvio"] = lote.ProtocoloEnvio;
            row["DataHoraRecepcao"] = (object)lote.DataHoraRecepcao ?? DBNull.Value;
            row["Status"] = lote.Status;

            if (lote.Id == 0)
            {
                _table.Rows.Add(row);

                // Rows left over from earlier calls are Unchanged after their own Update, so only
                // the new row is inserted.
                _adapter.Update(_table);

                // Atualizar o Id do lote com o valor do ultimo insert
                using (DbCommand cmd = DbConnector.Connection.CreateCommand())
                {
                    cmd.CommandType = CommandType.Text;
                    // @@IDENTITY returns the last identity created on this connection, which is
                    // the insert the adapter just ran, so this must follow the Update with no
                    // other insert in between. The table row's Id is not refreshed; a later Gravar
                    // with the new Id reloads that row through GetRow.
                    cmd.CommandText = "SELECT @@IDENTITY";

                    lote.Id = (int)cmd.ExecuteScalar();
                }
            }
            else
            {
                _adapter.Update(_table);
            }
        }
    }
}
