/*
 * Inserts batches of return records into EsocialMsgEventoRetorno through a data adapter whose
 * commands are derived once in the constructor from the table's schema. Gravar replaces the
 * table's rows with one new row per record and sends them all in a single Update. Every row it
 * sends is Added, so each call only inserts.
 */
using Welralix.DAL.Models;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;

namespace Welralix.DAL
{
    public class EsocialMsgEventoRetornoModel : IDisposable
    {
        private DbDataAdapter _adapter;
        private DataTable _table;

        public void Dispose()
        {
            _adapter?.Dispose();

            GC.SuppressFinalize(this);
        }

        public EsocialMsgEventoRetornoModel()
        {
            _adapter = DbConnector.ProviderFactory.CreateDataAdapter();

            DbCommand cmd = DbConnector.Connection.CreateCommand();

            cmd.CommandType = CommandType.Text;
            cmd.CommandText = "SELECT TOP 1 * FROM EsocialMsgEventoRetorno";

            _table = new DataTable();

            _adapter.SelectCommand = cmd;
            // FillSchema loads columns and keys without any rows, which gives NewRow the columns
            // that Gravar sets.
            _adapter.FillSchema(_table, SchemaType.Source);

            DbCommandBuilder cmdBuilder = DbConnector.ProviderFactory.CreateCommandBuilder();

            // OverwriteChanges makes the generated update and delete match rows by primary key
            // only.
            cmdBuilder.ConflictOption = ConflictOption.OverwriteChanges;
            cmdBuilder.DataAdapter = _adapter;

            _adapter.DeleteCommand = cmdBuilder.GetDeleteCommand();
            _adapter.InsertCommand = cmdBuilder.GetInsertCommand();
            _adapter.UpdateCommand = cmdBuilder.GetUpdateCommand();
        }

        public void Gravar(List<EsocialMsgEventoRetorno> registros)
        {
            if (registros.Count == 0)
            {
                return;
            }

            // Drops the previous call's rows so that only this batch is in the table.
            _table.Clear();

            foreach (EsocialMsgEventoRetorno registro in registros)
            {
                DataRow row = _table.NewRow();

                // DbEvento must be set. Its Id is the foreign key, and
                // EsocialMsgEventosModel.Gravar writes that Id back onto the event.
                row["IdEsocialMsgEvento"] = registro.DbEvento.Id;
                row["CodDepto"] = registro.CodDepto;
                row["FuncionarioID"] = registro.FuncionarioID;
                row["DtCompetencia"] = registro.DtCompetencia;
                row["TipoEvento"] = registro.TipoEvento;
                row["TipoValor"] = registro.TipoValor;
                row["Valor"] = registro.Valor;
                row["ValorDesconto"] = registro.ValorDesconto;

                _table.Rows.Add(row);
            }

            _adapter.Update(_table);
        }
    }
}
