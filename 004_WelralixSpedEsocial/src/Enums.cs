namespace Welralix.Sped.Esocial
{
    /// <summary>
    /// eSocial batch group (envioLoteEventos/@grupo): 1 table events, 2 non-periodic, 3 periodic.
    /// The callers name each group in several ways; the names are aliases of the three values.
    /// </summary>
    public enum GrupoEnvio
    {
        EventosTabela = 1, GrupoEvtTabelas = 1, TabelasAssociativas = 1, PrimeiroGrupo = 1,
        Eventos = 2, EventosNaoPeriodicos = 2, NaoPeriodico = 2, NaoPeriodicos = 2, SegundoGrupo = 2, RetornoBasico = 2, Desligamento = 2,
        EventosPeriodicos = 3, Periodico = 3, Periodicos = 3, S100 = 3, S1200 = 3
    }

    /// <summary>Value of the events' indRetif: 1 original, 2 rectification.</summary>
    public enum IndiceRetificacao
    {
        Original = 1, Normal = 1, Novo = 1, MovimentacaoOriginal = 1,
        Retificacao = 2, Retificador = 2, Substituicao = 2, EventoIncluido = 2
    }

    /// <summary>eSocial tpInsc.</summary>
    public enum TiposInscricao
    {
        Cnpj = 1, Cpf = 2, Caepf = 3, Cno = 4
    }
}
