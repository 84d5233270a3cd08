/*
 * One occurrence of an event; IdEsocialMsgEvento also decides which stored occurrences Gravar
 * deletes.
 */
namespace Welralix.DAL.Models
{
    public class EsocialMsgEventosOcorrencias
    {
        public int IdEsocialMsgEvento { get; set; }
        public byte Tipo { get; set; }
        public short Codigo { get; set; }
        public string Descricao { get; set; }
        public string Localizacao { get; set; }
    }
}
