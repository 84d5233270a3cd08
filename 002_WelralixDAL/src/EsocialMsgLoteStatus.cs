namespace Welralix.DAL
{
    /// <summary>
    /// Batch status values stored in the byte EsocialMsgLote.Status column.
    /// </summary>
    public enum EsocialMsgLoteStatus
    {
        Enviado = 1, // Lote enviado ao eSocial
        Processado = 2, // Todos os eventos do lote forem processados pelo eSocial
        Recusado = Processado, // A processed batch whose event has no receipt: the event was refused
        Descartado = 3 // Eventos do lote foram descartados, seja por erro de integridade ou por realizar o envio novamente
    }
}
