/*
 * Data for one EsocialMsgLotes row. Id 0 marks a lote not yet inserted, and
 * EsocialMsgLotesModel.Gravar sets Id from the new identity after inserting.
 */
using System;

namespace Welralix.DAL.Models
{
    public class EsocialMsgLote
    {
        public int Id { get; set; }
        public byte Ambiente { get; set; }
        public byte EmpregadorTipoInsc { get; set; }
        public string EmpregadorNrInsc { get; set; }
        public byte TransmissorTipoInsc { get; set; }
        public string TransmissorNrInsc { get; set; }
        public string ProtocoloEnvio { get; set; }
        public DateTime? DataHoraRecepcao { get; set; }
        public byte Status { get; set; }
    }
}
