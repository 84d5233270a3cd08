namespace Welralix.Sped.Esocial
{
    /// <summary>
    /// eSocial batch group (envioLoteEventos/@grupo): 1 table events, 2 non-periodic, 3 periodic.
    /// </summary>
    public enum GrupoEnvio
    {
        EventosTabela = 1, EventosNaoPeriodicos = 2, EventosPeriodicos = 3
    }

    /// <summary>Value of the events' indRetif: 1 original, 2 rectification.</summary>
    public enum IndiceRetificacao
    {
        Original = 1, Retificacao = 2
    }

    /// <summary>eSocial tpInsc.</summary>
    public enum TiposInscricao
    {
        Cnpj = 1, Cpf = 2, Caepf = 3, Cno = 4
    }
}
