/*
 * Data for one EsocialMsgEventoRetorno row. Gravar does not write Id, and it takes the event's
 * foreign key from DbEvento.Id.
 */
using System;

namespace Welralix.DAL.Models
{
    public class EsocialMsgEventoRetorno
    {
        public int Id { get; set; }
        public EsocialMsgEvento DbEvento { get; set; }
        public int CodDepto { get; set; }
        public int FuncionarioID { get; set; }
        public DateTime DtCompetencia { get; set; }
        public short TipoEvento { get; set; }
        public int TipoValor { get; set; }
        public decimal Valor { get; set; }
        public decimal ValorDesconto { get; set; }
    }
}
