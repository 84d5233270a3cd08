/*
 * Plain data for one EsocialMsgEventos row, filled and saved by EsocialMsgEventosModel.
 */
using System;

namespace Welralix.DAL.Models
{
    public class EsocialMsgEvento
    {
        public int Id { get; set; }
        public int IdEsocialMsgLote { get; set; }
        public byte Ambiente { get; set; }
        public string IdEvento { get; set; }
        public short CodEmpresa { get; set; }
        public short TipoEvento { get; set; }
        public string Competencia { get; set; }
        public byte IndPeriodoApuracao { get; set; }
        public byte SubTabelaWelralix { get; set; }
        /// <summary>
        /// Used as FuncionarioID for events 2200 and 2300, and for event 3000 as the Id of the
        /// cancelled event row.
        /// </summary>
        public int IdRegistroWelralix { get; set; }
        public string DescrRegistroWelralix { get; set; }
        public DateTime? DataHoraProcessamento { get; set; }
        public string NrRecibo { get; set; }
    }
}
