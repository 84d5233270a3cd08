/*
 * Replaces the stored occurrences of an event. Gravar deletes the existing rows for the first
 * item's event id, then inserts every item through an adapter built once from the table's schema.
 * All items are treated as belonging to one event, since only the first item's id decides what is
 * deleted.
 */
using Welralix.DAL.Models;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;

namespace Welralix.DAL
{
    public class EsocialMsgEventosOcorrenciasModel : IDisposable
    {
        private DbDataAdapter _adapter;
        private DataTable _table;

        public void Dispose()
        {
            _adapter?.Dispose();

            GC.SuppressFinalize(this);
        }

        public EsocialMsgEventosOcorrenciasModel()
        {
            _adapter = DbConnector.ProviderFactory.CreateDataAdapter();

            DbCommand cmd = DbConnector.Connection.CreateCommand();

            cmd.CommandType = CommandType.Text;
            cmd.CommandText = "SELECT TOP 1 * FROM EsocialMsgEventosOcorrencias";

            _table = new DataTable();

            _adapter.SelectCommand = cmd;
            _adapter.FillSchema(_table, SchemaType.Source);

            DbCommandBuilder cmdBuilder = DbConnector.ProviderFactory.CreateCommandBuilder();

            cmdBuilder.ConflictOption = ConflictOption.OverwriteChanges;
            cmdBuilder.DataAdapter = _adapter;
            
            // Only an insert command is derived, because Gravar only ever adds new rows to a
            // cleared table.
            _adapter.InsertCommand = cmdBuilder.GetInsertCommand();
        }
        public void Gravar(List<EsocialMsgEventosOcorrencias> ocorrencias)
        {
            if (ocorrencias.Count == 0)
            {
                return;
            }

            // The delete runs first and at once, so if the Update below fails, the old occurrences
            // are already gone.
            using (DbCommand cmd = DbConnector.Connection.CreateCommand())
            {
                cmd.CommandType = CommandType.Text;
                cmd.CommandText = "DELETE * FROM EsocialMsgEventosOcorrencias" +
                                  $" WHERE IdEsocialMsgEvento={ocorrencias[0].IdEsocialMsgEvento}";

                cmd.ExecuteNonQuery();
            }

            // Drops the previous call's rows so that only this batch is sent.
            _table.Clear();

            foreach (var ocorrencia in ocorrencias)
            {
                DataRow row = _table.NewRow();

                row["IdEsocialMsgEvento"] = ocorrencia.IdEsocialMsgEvento;
                row["Tipo"] = ocorrencia.Tipo;
                row["Codigo"] = ocorrencia.Codigo;
                row["Descricao"] = ocorrencia.Descricao;
                row["Localizacao"] = ocorrencia.Localizacao;

                _table.Rows.Add(row);
            }

            _adapter.Update(_table);
        }
    }
}
