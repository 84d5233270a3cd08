/*
 * Looks up an employee's registration and category for eSocial, reusing one adapter per instance
 * for the query.
 */
using System;
using System.Data;
using System.Data.Common;

namespace Welralix.DAL
{
    public class FuncionariosModel : IDisposable
    {
        private DbDataAdapter _adapter;

        public void Dispose()
        {
            _adapter?.Dispose();

            GC.SuppressFinalize(this);
        }

        public FuncionariosModel()
        {
            _adapter = DbConnector.ProviderFactory.CreateDataAdapter();
        }

        public void ObterMatriculaCategoria(int funcId, ref string matricula, ref string categoria)
        {
            var tblFunc = new DataTable();

            using (DbCommand cmd = DbConnector.Connection.CreateCommand())
            {
                cmd.CommandType = CommandType.Text;
                cmd.CommandText = $"SELECT Matricula, MatriculaEsocial, CategTrabalhadorEsocial FROM Funcionarios WHERE FuncionarioID = {funcId}";

                _adapter.SelectCommand = cmd;
                _adapter.Fill(tblFunc);
            }

            // An unknown funcId leaves the table empty, and Rows[0] throws.
            var rowFunc = tblFunc.Rows[0];

            // The as cast turns DBNull into null, so an empty or missing MatriculaEsocial falls
            // back to the numeric Matricula. The other two casts throw on DBNull.
            var mat = rowFunc["MatriculaEsocial"] as string;
            var matRH = (int)rowFunc["Matricula"];
            var cat = (short)rowFunc["CategTrabalhadorEsocial"];

            if (!string.IsNullOrEmpty(mat))
            {
                matricula = mat;
            }
            else
            {
                matricula = matRH.ToString();
            }

            // Pads to three digits: category 1 becomes "001" and 101 stays "101".
            categoria = $"{cat:000}";

        }
    }
}
