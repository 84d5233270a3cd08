namespace Welralix.DAL
{
    /// <summary>
    /// Batch status values stored in the byte EsocialMsgLote.Status column.
    /// </summary>
    public enum EsocialMsgLoteStatus
    {
        Enviado = 1, // Lote enviado ao eSocial
        Processado = 2, // Todos os eventos do lote forem processados pelo eSocial
        Descartado = 3, // Eventos do lote foram descartados, seja por erro de integridade ou por realizar o envio novamente
        Recusado = Processado // an event of a processed batch that has no receipt was refused
    }
}
